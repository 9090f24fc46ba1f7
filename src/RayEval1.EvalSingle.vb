' Runs one optical evaluation for a single object field, with the analysis chosen by
' EvalInterFace. It reads the field height and grid or patch settings from this form and traces
' the chief ray with ChiefTrace. It then dispatches to the spot-diagram, OPD, GMTF, Pspread or
' PspreadF354 routines and opens the matching result window. The global RayInterFace is held at 1
' during the chief trace, while the local RayInterFacei keeps the requested code so it can be put
' back on each exit. Code 7 handles one field of a batch: it opens no window and records the
' outcome in MMTFtyp(iMTFfield) and iCheckOPD, where iCheckOPD 2 selects the PspreadF354 path and
' 1 selects the GMTF path.
Imports System.Math
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

    '**** EXECUTION (OF ANALYSES) *************
    Private Sub EvalSingle()

        ' waveindex and waveIndex1 bound the P-V OPD wavelength loop, SPDwlIndex is the wavelength
        ' given to the chief trace, and waveIndex9 walks the 13 ChiefMemory slots.
        Dim waveindex, waveIndex1, SPDwlIndex, waveIndex9 As Short
        ' j starts at 0 and is tested after each analysis routine that receives it; a nonzero
        ' value ends the run early.
        Dim j As Short
        Dim NMTFfrq As Short
        Dim yy1 As Double
        Dim SurfYRayAim As Double
        Dim XRayAim As Double
        Dim PatchSize As Double
        Dim RayInterFacei As Short
        Dim ii As Short
        Dim errmsg As String

        Cursor.Current = Cursors.WaitCursor

        '******IMAGE HEIGHT & FIELD ANGLE **************
        RayInterFacei = EvalInterFace
        ' Code 7 takes its object height from MTFObj for the current field instead of the text
        ' box, so a batch can step through fields without touching the form.
        If RayInterFacei = 7 Then
            RayObjYV = MTFObj(iMTFfield)
            RayObjXV = 0.0
            RayObjZV = 0.0
        Else
            RayObjYV = Val(RayObjY.Text)
            RayObjXV = 0.0
            RayObjZV = 0.0
        End If
        ' With parallel aiming and an object distance of at least 1e8, RayObjYV is a fraction of
        ' the full field angle FANG. It is turned into a height ratio of tangents: FANG = 30 and
        ' RayObjYV = 0.5 give tan 15° / tan 30° = 0.268 / 0.577 ≈ 0.464. yy1 is set only here, so
        ' the two later tests of the same condition must stay identical to this one.
        If RayAiming = 1 And Abs(Th(0)) >= 10.0 ^ 8 Then
            yy1 = FANG * RayObjYV 'convert field angle to image height
            ' The product is checked before the tangent is taken, because the angle must stay
            ' below 90 degrees. This exit comes before RayInterFace is changed, so nothing needs
            ' restoring.
            If Abs(yy1) >= 90.0 Then
                If Language = "ENG" Then
                    MsgBox("Field Angle must be less than 90Deg.", , AppName)
                Else
                    MsgBox("90度以上の角度が指定されました", , AppName)
                End If
                RayObjY.Focus()
                Exit Sub
            End If
            yy1 = Tan(yy1 * System.Math.PI / 180.0) / Tan(FANG * System.Math.PI / 180.0)
            TempObjHtRate = yy1 'for wide angle lens
        End If
        ' The temp values hold the field as traced: either the raw field fraction or, under
        ' parallel aiming with a far object, the tangent ratio in yy1.
        RayObjYtemp = RayObjYV
        RayObjXtemp = RayObjXV
        If RayAiming = 1 And Abs(Th(0)) >= 10.0 ^ 8 Then
            RayObjYtemp = yy1
            RayObjXtemp = 0.0
        End If

        '************ GET EVALUATION CONDITION ***********
        DefocusZ = Val(Parm1Box.Text)
        ' Each option button picks a square pupil grid from 16 to 256 samples per side. If none is
        ' checked, NpupilSPD keeps the value it already had.
        If RayInterFacei = 2 Then
            If OptionButton(0).Checked = True Then
                NpupilSPD = 16
            ElseIf OptionButton(1).Checked = True Then
                NpupilSPD = 32
            ElseIf OptionButton(2).Checked = True Then
                NpupilSPD = 64
            ElseIf OptionButton(3).Checked = True Then
                NpupilSPD = 128
            ElseIf OptionButton(4).Checked = True Then
                NpupilSPD = 256
            End If 'OptionButton(0).Checked = True Then
        ElseIf RayInterFacei = 3 Then
            If OptionButton(0).Checked = True Then
                NpupilSPD = 16
            ElseIf OptionButton(1).Checked = True Then
                NpupilSPD = 32
            ElseIf OptionButton(2).Checked = True Then
                NpupilSPD = 64
            ElseIf OptionButton(3).Checked = True Then
                NpupilSPD = 128
            ElseIf OptionButton(4).Checked = True Then
                NpupilSPD = 256
            End If 'OptionButton(0).Checked = True Then
        ElseIf RayInterFacei = 4 Or (RayInterFacei = 7 And iCheckOPD = 1) Then
            ' For code 7, NfftGrid is the starting value, and it stays only when no option button
            ' is checked.
            If RayInterFacei = 7 Then NpupilSPD = NfftGrid
            If OptionButton(0).Checked = True Then
                NpupilSPD = 16
            ElseIf OptionButton(1).Checked = True Then
                NpupilSPD = 32
            ElseIf OptionButton(2).Checked = True Then
                NpupilSPD = 64
            ElseIf OptionButton(3).Checked = True Then
                NpupilSPD = 128
            ElseIf OptionButton(4).Checked = True Then
                NpupilSPD = 256
            End If 'OptionButton(0).Checked = True Then
        ElseIf RayInterFacei = 5 Then
            PatchSize = Val(Arg1Box.Text)
            ' A negative patch size is refused and focus returns to Arg1Box. Zero means the patch
            ' is derived from wavelength 1 and ImgNA.
            If PatchSize < 0.0 Then
                If Language = "ENG" Then
                    MsgBox("Patch size must be >0 .", , AppName)
                Else
                    MsgBox("パッチサイズは正値でなければなりません", , AppName)
                End If
                Arg1Box.Focus()
                RayInterFace = RayInterFacei
                Cursor.Current = Cursors.Default
                Exit Sub
            ElseIf PatchSize = 0 Then
                ' Worked case: WaveLen(1) = 587.56 and ImgNA = 0.25 give 0.5 × 0.58756 / 0.25 × 32
                ' ≈ 37.6.
                PatchSize = 0.5 * WaveLen(1) * 0.001 / ImgNA * 32.0 'Intensity patch set to resample the pupil at 1/2 of the most critical,highest frequency case
            End If
            IntensityPatch = PatchSize
            ' PatchHalfInt is simply half the patch, e.g. 18.8 for the 37.6 above.
            PatchHalfInt = PatchSize * 0.5
        ElseIf RayInterFacei = 51 Then
            'do nothing
        ElseIf RayInterFacei = 6 Or _
            RayInterFacei = 61 Or _
            (RayInterFace = 7 And iCheckOPD = 2) Then
            'do nothing
        End If

        'Compute Chief Ray
        SurfYRayAim = RayObjYV * SCY0
        ' X and Y aim offsets start at zero, and the aim height is the field value scaled by SCY0.
        ' Parallel aiming replaces that height with the tangent ratio yy1 times SCY0.
        XRayAim = 0.0
        Dim YRayAim As Double = 0.0
        If RayAiming = 1 And Abs(Th(0)) >= 10.0 ^ 8 Then
            SurfYRayAim = yy1 * SCY0
            XRayAim = 0.0 * SCY0
            YRayAim = 0.0 * SCY0
        End If
        ' RayInterFace is held at 1 while the chief ray is traced. Every exit after this point
        ' puts back the analysis code, either from RayInterFacei or as a constant. The trace
        ' reads the analysis code from tempRayInterFace, where a ray fan leaves its own 11.
        tempRayInterFace = RayInterFacei
        RayInterFace = 1
        Nstop = ASTOP

        ' Only code 3 traces the chief ray at the selected spot wavelength SPDwaveNbr. Every other
        ' listed case uses wavelength 1.
        If RayInterFacei = 2 Then
            SPDwlIndex = 1
        ElseIf RayInterFacei = 3 Then
            SPDwlIndex = SPDwaveNbr
        ElseIf RayInterFacei = 4 Then
            SPDwlIndex = 1
        ElseIf RayInterFacei = 7 And iCheckOPD = 1 Then
            SPDwlIndex = 1
        ElseIf RayInterFacei = 5 Or RayInterFacei = 51 Then
            SPDwlIndex = 1
        ElseIf RayInterFacei = 6 Or RayInterFacei = 61 Then
            SPDwlIndex = 1
        ElseIf RayInterFacei = 7 And iCheckOPD = 2 Then
            SPDwlIndex = 1
        End If

        ICENT = 1
        Dim ObjAstopCheck As Short = 0
        If ASTOP >= 1 Then ObjAstopCheck = 1
        Dim AstopCheck As Short = 1
        Dim XStart As Double = 0.0
        Dim YStart As Double = 0.0
        ' The flag stays 1 for code 7 and for any code not listed below, so only those runs let
        ' the chief trace show its own error messages. The other analyses trace quietly and rely
        ' on ChiefRayError, and the flag is cleared again straight after the trace.
        ChiefErrMessageDispFlag = 1
        If RayInterFacei = 2 Then
            ChiefErrMessageDispFlag = 0
        ElseIf RayInterFacei = 3 Then
            ChiefErrMessageDispFlag = 0
        ElseIf RayInterFacei = 4 Then
            ChiefErrMessageDispFlag = 0
        ElseIf RayInterFacei = 7 And iCheckOPD = 1 Then
            'do nothing
        ElseIf RayInterFacei = 5 Or RayInterFacei = 51 Then
            ChiefErrMessageDispFlag = 0
        ElseIf RayInterFacei = 6 Or RayInterFacei = 61 Then
            ChiefErrMessageDispFlag = 0
        ElseIf RayInterFacei = 7 And iCheckOPD = 2 Then
            'do nothing
        End If
        ' ChiefTrace reports back through globals: ChiefRayError, PlaneYeCt, ImageOpdError and
        ' DataMemory are read next.
        ChiefTrace(SurfYRayAim, XRayAim, YRayAim, SPDwlIndex, YStart, XStart, AstopCheck)
        ChiefErrMessageDispFlag = 0

        If ChiefRayError <> 0 Then
            RayInterFace = RayInterFacei
            Cursor.Current = Cursors.Default
            ' A failed chief ray marks the field with -3 in MMTFtyp and clears iCheckOPD for the
            ' caller of a code 7 batch. The same values are written for any code.
            MMTFtyp(iMTFfield) = -3
            iCheckOPD = 0
            Exit Sub
        End If

        PlaneYeCt1 = PlaneYeCt

        'If OPDcheck Err=True
        'Diffraction Calculation is stopped and show Caution Message
        If (RayInterFacei = 3 Or _
            RayInterFacei = 51 Or _
            RayInterFacei = 61) And ImageOpdError <> 0 Then
            RayInterFace = RayInterFacei
            If Language = "ENG" Then
                errmsg = "Reference Sphere is inside caustic."
                errmsg = errmsg & vbCrLf & "Select the other repherens sphere which is indicated"
                errmsg = errmsg & vbCrLf & "in the window of [Edit][Evaluation Condition...]"
            Else
                errmsg = "像側参照球面が火線の中にあります"
                errmsg = errmsg & vbCrLf & "像側参照球面の選択肢を変更してください"
                errmsg = errmsg & vbCrLf & "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                errmsg = errmsg & vbCrLf & "にあります。"
            End If
            MsgBox(errmsg, , AppName)
            Cursor.Current = Cursors.Default
            Me.Close()
            Exit Sub
        ElseIf RayInterFacei = 7 And ImageOpdError <> 0 Then
            RayInterFace = RayInterFacei
            Cursor.Current = Cursors.Default
            ImageOpdError = 0
            MMTFtyp(iMTFfield) = 0
            iCheckOPD = 1
            Exit Sub
        End If

        ' Snapshot of entries 0 to 12 of DataMemory at surface Msurf, taken straight after the
        ' chief trace. Entries 1 and 12 later become MTFCht and MTFChCos for code 7.
        For waveIndex9 = 0 To 12
            ChiefMemory(waveIndex9) = DataMemory(Msurf, waveIndex9)
        Next waveIndex9

        '==================================
        If RayAiming = 1 Then 'parallel ray aiming
            'do nothing
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then 'for Aplanatic Ray Aiming
            ' Only non-parallel aplanatic aiming with ObjNA above 0.1 computes the upper, lower
            ' and central direction cosines that the aplanatic analysis routines use.
            AplanaticRef(SurfYRayAim, XRayAim, YRayAim, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
        End If 'RayAiming = 1
        '==================================

        RayInterFace = RayInterFacei 'is transfered to the global variable

        '*************** EVALUATION FUNCTION ******************
        If RayInterFace = 2 Then

            SPDcallFlag = 1
            ImageDirectionCheck = 0

            If RayAiming = 1 Then 'for wide angle lens
                ' The wide variant serves parallel aiming and the aplanatic variant serves
                ' everything else. The same pairing is used for the OPD and GMTF branches.
                SPDwideCheck(j)
            Else  'RayAiming = 1
                SPDAplanaCheck(j)
            End If 'RayAiming = 1

            ' When j = 1 the spot diagram is dropped: code 2 is put back and this form stays open.
            If j = 1 Then
                RayInterFace = 2
                Exit Sub
            End If

            ' ImageDirectionCheck counts rays that reached the image surface from behind. It is
            ' reported once and then cleared for the next run.
            If ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                ImageDirectionCheck = 0
            End If

            '*************** SPDdrawing ******************
            SingleSpotGeneration(SPDwaveNbr, RayObjYV, RayObjXV)

            ' The previous RoutG is closed and its menus and size are set up again before Show.
            ' FormOrPicFlag decides whether the OutP and OutQ menus appear.
            Me.Visible = False
            RoutG.Close()
            If FormOrPicFlag = 0 Then
                RoutG.OutP.Visible = False
                RoutG.OutQ.Visible = False
            Else
                RoutG.OutP.Visible = True
                RoutG.OutQ.Visible = True
            End If
            RoutG.PlotAiryDisk.Visible = True
            RoutG.Copy.Visible = False
            RoutG.Copy2.Visible = True
            RoutG.SpdScaleMenu.Visible = True
            RoutG.MenuNumeric.Visible = False
            RoutG.Owner = MIVIRO
            RayInterFace = 2

            RoutG.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            RoutG.Top = MIVIRO.Top + 30
            RoutG.Left = MIVIRO.Left + 30
            RoutG.Width = 1000
            RoutG.Height = 500
            If Language = "ENG" Then
                RoutG.Text = "Spot Diagram"
            Else
                RoutG.Text = "スポットダイアグラム"
            End If
            RoutG.Show()
            ' RoutG opens modeless, so the main window, and the lens drawing if one is open, are
            ' disabled by hand while the spot diagram is up.
            MIVIRO.Enabled = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        ElseIf RayInterFace = 3 Then

            ImageDirectionCheck = 0
            If RayAiming = 1 Then 'for wide angle lens
                OPDplotWide()
            Else  'RayAiming = 1
                OPDplotAplanatic()
            End If 'RayAiming = 1

            ' A non-positive NOBS after the OPD plot ends the run with code 3 restored and this
            ' form still open.
            If NOBS <= 0 Then
                RayInterFace = 3
                Exit Sub
            End If

            'if ImageOpdChk Err=True Print Caution Message
            If ImageOpdError <> 0 Then
                RayInterFace = RayInterFacei
                If Language = "ENG" Then
                    errmsg = "Reference Sphere is inside caustic."
                    errmsg = errmsg & vbCrLf & "Select the other repherens sphere which is indicated"
                    errmsg = errmsg & vbCrLf & "in the window of [Edit][Evaluation Condition...]"
                Else
                    errmsg = "像側参照球面が火線の中にあります"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢を変更してください"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                    errmsg = errmsg & vbCrLf & "にあります。"
                End If
                MsgBox(errmsg, , AppName)
                Cursor.Current = Cursors.Default
                Me.Close()
                Exit Sub
            End If

            If ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                ImageDirectionCheck = 0
            End If

            ' This form closes before SplineExe runs, so the OPD result is produced after the form
            ' is gone.
            Me.Close()
            SplineExe()

        ElseIf RayInterFace = 4 Or (RayInterFace = 7 And iCheckOPD = 1) Then

            ' Only a plain code 4 run clears the direction count, so a code 7 batch on this path
            ' keeps its earlier count.
            If RayInterFacei = 4 Then ImageDirectionCheck = 0
            If RayAiming = 1 Then 'for wide angle lens
                GMTFwide(j)
            Else  'RayAiming = 1 
                GMTFAplanatic(j)
            End If 'RayAiming = 1

            ' A nonzero j on the code 7 path marks the field with -1 in MMTFtyp instead of showing
            ' anything.
            If j <> 0 Then
                If RayInterFacei = 7 Then
                    MMTFtyp(iMTFfield) = -1
                    RayInterFace = 7 'restoring correct value
                    Exit Sub
                Else
                    RayInterFace = 4 'restoring correct value
                    Exit Sub
                End If
            End If

            If RayInterFacei = 4 And ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                ImageDirectionCheck = 0
            End If

            ' For code 7 the jump lands on FrontGateEval9, which passes straight on to MtfEnd9.
            ' This skips both the window and the MMTFG copy.
            If EvalInterFace = 7 Then GoTo FrontGateEval9

            Me.Hide()
            Me.Close()
            Rout.MnuGraph.Visible = True
            Rout.Copy.Visible = True
            Rout.Owner = MIVIRO
            ' ShowDialog blocks until Rout is closed. Only after that are MIVIRO and the lens
            ' drawing disabled.
            Rout.ShowDialog()
            MIVIRO.Enabled = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = False 'for the modal condition

        ElseIf RayInterFace = 5 Then
            ' Pspread is followed by SplineExe for code 5, while code 6 shows Rout modeless after
            ' Pspread and leaves this form open.
            Pspread()
            SplineExe()

        ElseIf RayInterFace = 51 Then
            ImageDirectionCheck = 0
            PspreadF354(j)
            If j <> 0 Then
                RayInterFace = 51 'restoring correct value
                Exit Sub
            End If

            'if ImageOpdError <> 0 Print Caution Message
            If ImageOpdError <> 0 Then
                RayInterFace = 51
                If Language = "ENG" Then
                    errmsg = "Reference Sphere is inside caustic."
                    errmsg = errmsg & vbCrLf & "Select the other repherens sphere which is indicated"
                    errmsg = errmsg & vbCrLf & "in the window of [Edit][Evaluation Condition...]"
                Else
                    errmsg = "像側参照球面が火線の中にあります"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢を変更してください"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                    errmsg = errmsg & vbCrLf & "にあります。"
                End If
                MsgBox(errmsg, , AppName)
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            If ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                ImageDirectionCheck = 0
            End If

            Me.Close()
            SplineExe()

        ElseIf RayInterFace = 6 Then
            Pspread()
            Rout.Show()

        ElseIf RayInterFace = 61 Or (RayInterFace = 7 And iCheckOPD = 2) Then

            ' For a code 7 field the chief-ray values saved after the trace are stored per field
            ' before PspreadF354 runs.
            If RayInterFace = 7 Then
                MTFCht(iMTFfield) = ChiefMemory(1)
                MTFChCos(iMTFfield) = ChiefMemory(12)
            End If

            If RayInterFace = 61 Then ImageDirectionCheck = 0
            ' DirectionMessageOut is cleared only for field 1 and set once the message is shown,
            ' so a batch warns about back-side rays at most once.
            If RayInterFace = 7 And iMTFfield = 1 Then DirectionMessageOut = 0


            ImageDirectionCheck = 0
            PspreadF354(j)
            If RayInterFace = 61 And ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                ImageDirectionCheck = 0
            End If
            If RayInterFace = 7 And ImageDirectionCheck > 0 And DirectionMessageOut = 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                End If
                DirectionMessageOut = 1
            End If

            ' The j test runs after the direction messages, so a warning can still appear for a
            ' run that is then abandoned.
            If j <> 0 Then
                If RayInterFacei = 7 Then
                    MMTFtyp(iMTFfield) = -1
                    RayInterFace = 7 'restoring correct value
                    Exit Sub
                Else
                    RayInterFace = 61 'restoring correct value
                    Exit Sub
                End If
            End If

            'if ImageOpdError <> 0 Print Caution Message
            If ImageOpdError <> 0 Then
                ' A code 7 field with an OPD error gets MMTFtyp = 1 and iCheckOPD = 1, which sends
                ' its next run to the GMTF branch. No message is shown for it.
                If RayInterFacei = 7 Then
                    MMTFtyp(iMTFfield) = 1
                    iCheckOPD = 1
                    RayInterFace = 7
                    Exit Sub
                Else
                    RayInterFace = 61
                End If
                If Language = "ENG" Then
                    errmsg = "Reference Sphere is inside caustic."
                    errmsg = errmsg & vbCrLf & "Select the other repherens sphere which is indicated"
                    errmsg = errmsg & vbCrLf & "in the window of [Edit][Evaluation Condition...]"
                Else
                    errmsg = "像側参照球面が火線の中にあります"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢を変更してください"
                    errmsg = errmsg & vbCrLf & "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                    errmsg = errmsg & vbCrLf & "にあります。"
                End If
                MsgBox(errmsg, , AppName)
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' SPDwaveNbr = 0 checks every wavelength from 1 to Nwave; otherwise only index SPDwaveNbr is
            ' checked. Wavelengths with zero weight are skipped.
            If SPDwaveNbr = 0 Then
                waveIndex1 = 1
                waveindex = Nwave
            Else
                waveIndex1 = SPDwaveNbr
                waveindex = SPDwaveNbr
            End If

            For ii = waveIndex1 To waveindex

                If WaveWgt(ii) = 0 Then Continue For
                ' The P-V OPD is put in waves. For example, peak 0.30 and valley -0.29 at WaveLen
                ' 587.56 give 0.59 / 0.58756 ≈ 1.004, which is then compared with PVopdLim.
                PVopdCheck(ii) = (PeakOpdCheck(ii) - ValleyOpdCheck(ii)) / _
                    (WaveLen(ii) * 0.001)

                ' Code 61 refuses the run with a message. Code 7 instead marks the field with 1
                ' and switches it to the GMTF path.
                If PVopdCheck(ii) > PVopdLim Then
                    If RayInterFacei = 61 Then
                        RayInterFace = 61
                        If Language = "ENG" Then
                            errmsg = "P-V OPD "
                            errmsg = errmsg & "exceeds Max P-V OPD"
                            errmsg = errmsg & vbCrLf & " (the limit condition "
                            errmsg = errmsg & vbCrLf & "to apply diffraction calculation effectively)"
                        Else
                            errmsg = "P-V OPD "
                            errmsg = errmsg & "が波動光学的MTFの実行条件の"
                            errmsg = errmsg & vbCrLf & "『上限P-V OPD』欄"
                            errmsg = errmsg & vbCrLf & "で指定された値を超えます。"
                        End If
                        MsgBox(errmsg, , AppName)
                        RayInterFace = 61
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    Else
                        MMTFtyp(iMTFfield) = 1
                        iCheckOPD = 1
                        RayInterFace = 7
                        Exit Sub
                    End If
                End If

            Next ii

            If EvalInterFace = 7 Then

                ' An interval of zero is replaced in the global itself. With MTFfrqMax = 100 it
                ' gives 10 steps of 10, so 11 frequency points are copied.
                If MTFfrqInterval = 0 Then
                    NMTFfrq = 10
                    MTFfrqInterval = MTFfrqMax / 10
                Else
                    ' CType rounds to the nearest Short. For example, MTFfrqMax = 100 with
                    ' interval 30 gives 3.33 + 0.05 = 3.38, which becomes 3, so points 0 to 3 are
                    ' kept.
                    NMTFfrq = CType(MTFfrqMax / MTFfrqInterval + 0.05, Short)
                End If

                For ii = 0 To NMTFfrq
                    ' Rows 1 and 2 of MTFG are stored under the current field, so each field of a
                    ' batch keeps its own curves.
                    MMTFG(iMTFfield, 1, ii) = MTFG(1, ii)
                    MMTFG(iMTFfield, 2, ii) = MTFG(2, ii)
                Next ii

            End If

            'On Eval no write screen
FrontGateEval9:
            ' Code 7 reaches this point either from the PspreadF354 path or by the jump from the
            ' GMTF path. In both cases it skips the window and goes to MtfEnd9.
            If EvalInterFace = 7 Then
                GoTo MtfEnd9
            End If

            Me.Hide()
            Me.Close()

            Rout.MnuGraph.Visible = True
            Rout.Copy.Visible = True
            Rout.Owner = MIVIRO
            Rout.ShowDialog()
            MIVIRO.Enabled = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = False 'for the modal condition

MtfEnd9:

        End If

        ' Every path that reaches the end puts back the requested code. The early exits above do
        ' this themselves before leaving.
        RayInterFace = RayInterFacei 'restore everything
        Cursor.Current = Cursors.Default

    End Sub

End Class
