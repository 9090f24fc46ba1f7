' Runs one optical evaluation for a single field point, with the kind of evaluation picked by the
' code in EvalInterFace. It first fixes the object point, turning a relative field angle into a
' tangent ratio when the object is at infinity and ray aiming is on, and scales it by SCY0. It
' then traces the chief ray through ComAnalysis.ChiefTrace and stops on a trace or
' reference-sphere error. After that it runs the analysis routine for the chosen code. Codes other
' than 7 open a result window, while code 7 stores its per-field result in MMTFtyp, MMTFG, MTFCht
' and MTFChCos. RayInterFace is held at 1 while the chief ray is traced and is set back to
' EvalInterFace on most exits.
Imports System.Math
Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

    Private Sub EvalSingle()
        Dim iFRAME, ii, j1, i, Nbr As Short
        Dim iPatch As Double
        Dim NumSperd, waveNbr As Short
        Dim ObsBear As Short
        Dim ErrMessage As String
        Dim TempObjHt As Double
        ' The wait cursor is reset to the default on most exit paths, including the common exit at
        ' label 277.
        Cursor.Current = Cursors.WaitCursor

        ' Code 7 takes its Y object height from MTFObj for the current field index iMTFfield, and
        ' every other code keeps the RayObjYV already set. X and Z are zeroed in both cases, so
        ' only a meridional point is evaluated.
        Select Case EvalInterFace
            Case 7
                RayObjYV = MTFObj(iMTFfield)
                RayObjXV = 0.0#
                RayObjZV = 0.0#
            Case Else
                RayObjYV = RayObjYV
                RayObjXV = 0.0#
                RayObjZV = 0.0#
        End Select

        ' Object point of Axial Ray is at the infinity && RayAiming=1
        If RayAiming = 1 And Abs(Th(0)) >= 1.0E+8 Then
            ' For an object at infinity (Th(0) of at least 1e8), RayObjYV is read as a fraction of
            ' the maximum field angle FANG in degrees; for example FANG = 20 and RayObjYV = 0.5
            ' give 10 degrees.
            TempObjHt = FANG * RayObjYV
            ' The tangent in the next step grows without bound as the angle nears 90 degrees, so
            ' such angles are rejected before any tracing.
            If Abs(TempObjHt) >= 90.0# Then
                If Language = "ENG" Then
                    MsgBox("Field Angle must be less than 90Deg.", , AppName)
                Else
                    MsgBox("90度以上の角度が指定されました", , AppName)
                End If
                Exit Sub
            End If
            ' Converts the angle into a relative height that is linear in tangent: 10 degrees with
            ' FANG = 20 gives tan 10 / tan 20 = 0.1763 / 0.3640, about 0.4845.
            TempObjHt = Tan(TempObjHt * PI / 180.0#) / Tan(FANG * PI / 180.0#)
            TempObjHtRate = TempObjHt
        End If
        ' The temp coordinates carry the plain object height, or the tangent ratio when the object
        ' is at infinity with ray aiming.
        RayObjYtemp = RayObjYV
        RayObjXtemp = RayObjXV

        ' Object point of Axial Ray is at the infinity && RayAiming=1
        If RayAiming = 1 And Abs(Th(0)) >= 1.0E+8 Then
            RayObjYtemp = TempObjHt
            RayObjXtemp = 0.0#
        End If

        DefocusZ = 0.0#
        ' Of these codes, only code 7 with iCheckOPD = 1 acts here: the pupil sampling NpupilSPD
        ' is taken from NpupilDev.
        Select Case EvalInterFace
            Case 2
            Case 3
            Case 4
            Case 5
            Case 51
            Case 6
            Case 61
            Case 7
                If iCheckOPD = 1 Then
                    If EvalInterFace = 7 Then
                        NpupilSPD = NpupilDev
                    End If
                End If
        End Select

        Select Case EvalInterFace

            Case 5
                iPatch = iPatch
                If iPatch < 0.0# Then
                    If Language = "ENG" Then
                        MsgBox("Patch size must be >0 .", , AppName)
                    Else
                        MsgBox("パッチサイズは正値でなければなりません", , AppName)
                    End If
                    RayInterFace = EvalInterFace
                    Cursor.Current = Cursors.Default
                    Exit Sub
                ElseIf iPatch = 0.0# Then
                    ' A zero patch size picks a default from the first wavelength and the image
                    ' NA; WaveLen(1) = 0.5876 and ImgNA = 0.1 give 0.5 * 0.0005876 / 0.1 * 32,
                    ' about 0.094.
                    iPatch = 0.5 * WaveLen(1) * 0.001 / ImgNA * 32
                End If
                ' PatchHalfInt keeps half the patch width next to the full width.
                IntensityPatch = iPatch
                PatchHalfInt = iPatch * 0.5
        End Select

        ' Object Height Scaled down
        Dim objYscale As Double = RayObjYV * SCY0
        ' The object height is multiplied by SCY0 before tracing, and the infinite-object case
        ' below scales the tangent ratio in the same way.
        Dim objXscale As Double = 0.0#
        Dim objZscale As Double = 0.0#

        '***Object point of Axial Ray is at the infinity && RayAiming=1
        If RayAiming = 1 And Abs(Th(0)) >= 1.0E+8 Then
            objYscale = TempObjHt * SCY0 '(tmporary
            objXscale = 0.0# * SCY0 '(tmporary
            objZscale = 0.0# * SCY0
        End If

        ' RayInterFace stays 1 during the chief-ray trace and is set back to EvalInterFace once
        ' the trace succeeds, or on an error exit.
        RayInterFace = 1
        Nstop = ASTOP

        'CHIEFTRACE
        If EvalInterFace = 2 Then waveNbr = 1
        ' Through-focus code 3 traces at the chosen SPDwaveNbr, and the other listed codes trace
        ' at wavelength index 1.
        If EvalInterFace = 3 Then waveNbr = SPDwaveNbr
        If EvalInterFace = 4 Then waveNbr = 1
        If (EvalInterFace = 7) And (iCheckOPD = 1) Then waveNbr = 1
        If (EvalInterFace = 5) Or (EvalInterFace = 51) Then waveNbr = 1
        If (EvalInterFace = 6) Or (EvalInterFace = 61) Then waveNbr = 1
        If (EvalInterFace = 7) And (iCheckOPD = 2) Then waveNbr = 1

        ICENT = 1
        Dim ASTOPFLAG As Short = 0
        If ASTOP >= 1 Then ASTOPFLAG = 1
        Dim SPDFLAG As Short = 1
        Dim RayXobj As Double = 0.0#
        Dim RayYobj As Double = 0.0#

        ' Chief-ray error messages stay enabled only for code 7 or an unlisted code; the flag is
        ' cleared again right after the trace.
        ChiefErrMessageDispFlag = 1
        Select Case EvalInterFace
            Case 2
                ChiefErrMessageDispFlag = 0
            Case 3
                ChiefErrMessageDispFlag = 0
            Case 4
                ChiefErrMessageDispFlag = 0
            Case 5
                ChiefErrMessageDispFlag = 0
            Case 51
                ChiefErrMessageDispFlag = 0
            Case 6
                ChiefErrMessageDispFlag = 0
            Case 61
                ChiefErrMessageDispFlag = 0
            Case 7
                If iCheckOPD = 2 Then

                End If
        End Select
        ' The trace reports back through ChiefRayError, ImageOpdError, PlaneYeCt and DataMemory,
        ' which the steps below read.
        ComAnalysis.ChiefTrace(objYscale, objXscale, objZscale, waveNbr, RayXobj, RayYobj, SPDFLAG)
        ChiefErrMessageDispFlag = 0
        ' A failed chief ray marks the field with MMTFtyp = -3 and clears iCheckOPD, so a code 7
        ' caller can tell the field was not evaluated.
        If ChiefRayError <> 0 Then
            RayInterFace = EvalInterFace
            Cursor.Current = Cursors.Default
            MMTFtyp(iMTFfield) = -3
            iCheckOPD = 0
            Exit Sub
        Else
            PlaneYeCt1 = PlaneYeCt
            ' A reference sphere inside the caustic is fatal for codes 3, 51 and 61: the message
            ' is shown and this form is closed.
            If (EvalInterFace = 3 Or EvalInterFace = 51 Or EvalInterFace = 61) And ImageOpdError <> 0 Then
                RayInterFace = EvalInterFace
                If Language = "ENG" Then
                    ErrMessage = "Reference Sphere is inside caustic."
                    ErrMessage = ErrMessage + vbCrLf + "Select the other repherens sphere which is indicated"
                    ErrMessage = ErrMessage + vbCrLf + "in the window of [Edit][Evaluation Condition...]"
                Else
                    ErrMessage = "像側参照球面が火線の中にあります"
                    ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢を変更してください"
                    ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                    ErrMessage = ErrMessage + vbCrLf + "にあります。"
                End If

                MsgBox(ErrMessage, , AppName)
                Cursor.Current = Cursors.Default
                Me.Close()
                Exit Sub
            ElseIf (EvalInterFace = 7) And (ImageOpdError <> 0) Then
                RayInterFace = EvalInterFace
                Cursor.Current = Cursors.Default
                ImageOpdError = 0
                MMTFtyp(iMTFfield) = 0
                iCheckOPD = 1
                Exit Sub
            End If


            ' Copies the 13 chief-ray values, indexes 0 to 12, stored for surface Msurf; entries 1
            ' and 12 later become the per-field height and cosine for code 7.
            For iFRAME = 0 To 12
                ChiefMemory(iFRAME) = DataMemory(Msurf, iFRAME)
            Next

            ' Ray aiming needs no extra step here. Aplanatic references, which fill the upper,
            ' lower and central direction cosines, are set up only with AplanaticAiming and an
            ' object NA above 0.1.
            If RayAiming = 1 Then
                '***PROCESS OF APLANATIC AIMING***
            ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
                ComAnalysis.AplanaticRef(objYscale, objXscale, objZscale, YcosUp, YcosLo,
                                         XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
            End If

            ' From here RayInterFace carries the evaluation code, and it picks exactly one of the
            ' branches below.
            RayInterFace = EvalInterFace
            ' ***Spot Diagram
            If RayInterFace = 2 Then
                SPDcallFlag = 1
                ImageDirectionCheck = 0
                ' The pre-check matches the aiming mode. A nonzero ObsBear aborts the spot diagram
                ' without opening a window.
                If RayAiming = 1 Then
                    SPDwideCheck(ObsBear)
                Else
                    SPDAplanaCheck(ObsBear)
                End If
                If ObsBear = 1 Then
                    RayInterFace = 2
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

                ' The spot diagram is generated at the chosen wavelength for the unscaled object
                ' point. This form is then closed, and RoutG is set up as a spot-diagram window
                ' with the spot-specific menus shown.
                SingleSpotGeneration(SPDwaveNbr, RayObjYV, RayObjXV)
                Me.Hide()
                Me.Close()
                RoutG.Close()
                ' FormOrPicFlag decides whether the OutP and OutQ controls on RoutG are visible.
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

                ' The window is placed 30 pixels right and below the main MIVIRO window at a fixed
                ' 1000 by 500 size.
                RoutG.StartPosition = FormStartPosition.Manual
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
                ' The main window and any drawn lens view are disabled while the result window is
                ' open; they are not enabled again in this method.
                MIVIRO.Enabled = False
                If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
                ' The jump skips every later branch and goes to the common exit, which restores
                ' RayInterFace and the cursor.
                GoTo 277
            End If

            ' **Through focus spot diagram
            If RayInterFace = 3 Then
                ImageDirectionCheck = 0
                If RayAiming = 1 Then
                Else
                End If
                ' Through focus needs a positive NOBS, and the caustic check is repeated here
                ' before this form closes.
                If NOBS <= 0 Then
                    RayInterFace = 3
                    Exit Sub
                End If

                If ImageOpdError <> 0 Then
                    RayInterFace = EvalInterFace
                    If Language = "ENG" Then
                        ErrMessage = "Reference Sphere is inside caustic."
                        ErrMessage = ErrMessage + vbCrLf + "Select the other repherens sphere which is indicated"
                        ErrMessage = ErrMessage + vbCrLf + "in the window of [Edit][Evaluation Condition...]"
                    Else
                        ErrMessage = "像側参照球面が火線の中にあります"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢を変更してください"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                        ErrMessage = ErrMessage + vbCrLf + "にあります。"
                    End If
                    MsgBox(ErrMessage, , AppName)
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

                Me.Close()
                GoTo 277
            End If

            ' ***Geometrical Aberration
            If RayInterFace = 4 Or ((RayInterFace = 7) And iCheckOPD = 1) Then
                If EvalInterFace = 4 Then ImageDirectionCheck = 0
                If RayAiming = 1 Then
                    GMTFwide(ObsBear)
                Else
                    GMTFAplanatic(ObsBear)
                End If

                ' A nonzero ObsBear ends the evaluation. For code 7 the field is marked with
                ' MMTFtyp = -1.
                If ObsBear <> 0 Then
                    If EvalInterFace = 7 Then
                        ' The GMTF is unavailable
                        ' The Wave Optical MTF=-1
                        MMTFtyp(iMTFfield) = -1
                        RayInterFace = 7
                    Else
                        RayInterFace = 4
                    End If
                    Exit Sub
                End If
                If EvalInterFace = 4 Then
                    If ImageDirectionCheck > 0 Then
                        If Language = "ENG" Then
                            MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                        Else
                            MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                        End If
                        ImageDirectionCheck = 0
                    End If
                End If
                ' Code 7 runs without showing anything. Other codes show Rout modally, so the
                ' lines after ShowDialog run only once Rout is closed.
                If EvalInterFace <> 7 Then
                    Me.Hide()
                    Me.Close()
                    Rout.MnuGraph.Visible = True
                    Rout.Copy.Visible = True
                    Rout.Owner = MIVIRO
                    Rout.ShowDialog()

                    MIVIRO.Enabled = False
                    If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
                End If
                GoTo 277
            End If

            ' *** PixelTransferFunction
            If RayInterFace = 5 Then GoTo 277
            If RayInterFace = 51 Then
                ImageDirectionCheck = 0

                ' Code 51 runs the same spread calculation as code 61, but it has no P-V OPD check
                ' and opens no window.
                PspreadF354(ObsBear)

                If ObsBear <> 0 Then
                    RayInterFace = 51
                    Exit Sub
                End If
                If ImageOpdError <> 0 Then
                    RayInterFace = 51
                    If Language = "ENG" Then
                        ErrMessage = "Reference Sphere is inside caustic."
                        ErrMessage = ErrMessage + vbCrLf + "Select the other repherens sphere which is indicated"
                        ErrMessage = ErrMessage + vbCrLf + "in the window of [Edit][Evaluation Condition...]"
                    Else
                        ErrMessage = "像側参照球面が火線の中にあります"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢を変更してください"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                        ErrMessage = ErrMessage + vbCrLf + "にあります。"
                    End If
                    MsgBox(ErrMessage, , AppName)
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
                GoTo 277
            End If
            If RayInterFace = 6 Then GoTo 277

            ' *** Physical-Optical MTF (PTF) 
            If RayInterFace = 61 Or ((RayInterFace = 7) And iCheckOPD = 2) Then

                ' For code 7 the chief-ray height and direction cosine are kept per field for the
                ' MTF result.
                If RayInterFace = 7 Then
                    MTFCht(iMTFfield) = ChiefMemory(1)
                    MTFChCos(iMTFfield) = ChiefMemory(12)
                End If

                If RayInterFace = 61 Then ImageDirectionCheck = 0
                ' DirectionMessageOut is reset only at the first field, so in code 7 the
                ' opposite-direction warning appears at most once across a run over fields.
                If (RayInterFace = 7) And (iMTFfield = 1) Then DirectionMessageOut = 0

                ImageDirectionCheck = 0

                PspreadF354(ObsBear)

                If RayInterFace = 61 Then
                    If ImageDirectionCheck > 0 Then
                        If Language = "ENG" Then
                            MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                        Else
                            MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                        End If
                        ImageDirectionCheck = 0
                    End If
                End If

                If (RayInterFace = 7) And (ImageDirectionCheck > 0) And (DirectionMessageOut = 0) Then
                    If Language = "ENG" Then
                        MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", , AppName)
                    Else
                        MsgBox("(!注意!）像面に裏側から入射する光線があります。", , AppName)
                    End If
                    DirectionMessageOut = 1
                End If

                ' Code 7 results are marked here: -1 when ObsBear is nonzero, and 1 with iCheckOPD
                ' = 1 when the reference sphere fails. That second case sends the field to the
                ' geometrical branch.
                If ObsBear <> 0 Then
                    If EvalInterFace = 7 Then
                        MMTFtyp(iMTFfield) = -1
                        RayInterFace = 7
                    Else
                        RayInterFace = 61
                    End If
                    Exit Sub
                ElseIf ImageOpdError <> 0 Then
                    If EvalInterFace = 7 Then
                        MMTFtyp(iMTFfield) = 1
                        iCheckOPD = 1
                        RayInterFace = 7
                        Exit Sub
                    End If
                    RayInterFace = 61
                    If Language = "ENG" Then
                        ErrMessage = "Reference Sphere is inside caustic."
                        ErrMessage = ErrMessage + vbCrLf + "Select the other repherens sphere which is indicated"
                        ErrMessage = ErrMessage + vbCrLf + "in the window of [Edit][Evaluation Condition...]"
                    Else
                        ErrMessage = "像側参照球面が火線の中にあります"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢を変更してください"
                        ErrMessage = ErrMessage + vbCrLf + "像側参照球面の選択肢はメインメニューの[編集][評価条件の設定]"
                        ErrMessage = ErrMessage + vbCrLf + "にあります。"
                    End If
                    MsgBox(ErrMessage, , AppName)
                    Cursor.Current = Cursors.Default
                    Exit Sub
                ElseIf SPDwaveNbr = 0 Then
                    i = 1
                    Nbr = Nwave
                Else
                    i = 1
                    Nbr = 1
                End If

                For ii = i To Nbr
                    ' Wavelengths with zero weight are skipped through the jump to the loop's
                    ' Next.
                    If WaveWgt(ii) = 0 Then GoTo 7899
                    ' P-V OPD is expressed in waves: a peak minus valley of 0.0012 at WaveLen 0.6
                    ' gives 0.0012 / 0.0006 = 2, which exceeds a PVopdLim of 1.
                    PVopdCheck(ii) = (PeakOpdCheck(ii) - ValleyOpdCheck(ii)) / (WaveLen(ii) * 0.001)
                    If PVopdCheck(ii) > PVopdLim Then
                        ' Code 61 stops with a message. Code 7 instead marks the field with
                        ' MMTFtyp = 1 and iCheckOPD = 1 so that it falls back to the geometrical
                        ' MTF.
                        If EvalInterFace = 61 Then
                            RayInterFace = 61
                            If Language = "ENG" Then
                                ErrMessage = "P-V OPD "
                                ErrMessage = ErrMessage + "exceeds Max P-V OPD"
                                ErrMessage = ErrMessage + vbCrLf + " (the limit condition "
                                ErrMessage = ErrMessage + vbCrLf + "to apply diffraction calculation effectively)"
                            Else
                                ErrMessage = "P-V OPD "
                                ErrMessage = ErrMessage + "が波動光学的MTFの実行条件の"
                                ErrMessage = ErrMessage + vbCrLf + "『上限P-V OPD』欄"
                                ErrMessage = ErrMessage + vbCrLf + "で指定された値を超えます。"
                            End If

                            MsgBox(ErrMessage, , AppName)
                            RayInterFace = 61
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        Else
                            MMTFtyp(iMTFfield) = 1
                            iCheckOPD = 1
                            RayInterFace = 7
                            Exit Sub 'KMTF
                        End If
                    End If
7899:           Next

                ' The P-V OPD is less than the Upper Limit OPD

                ' The MTF table for AVERAGE of TANGENTIAL & SAGITTAL
                If EvalInterFace = 7 Then
                    ' A zero interval defaults to 10 steps and writes MTFfrqMax / 10 back into
                    ' MTFfrqInterval. Otherwise the step count rounds the ratio: a maximum of 100
                    ' with interval 12 gives 8.38, so CShort gives 8.
                    If MTFfrqInterval = 0.0# Then
                        NumSperd = 10
                        MTFfrqInterval = MTFfrqMax / 10.0#
                    Else
                        NumSperd = CShort(MTFfrqMax / MTFfrqInterval + 0.05)
                    End If
                    ' Rows 1 and 2 of MTFG are copied for frequency steps 0 to NumSperd into this
                    ' field's slot of MMTFG.
                    For j1 = 0 To NumSperd
                        MMTFG(iMTFfield, 1, j1) = MTFG(1, j1)
                        MMTFG(iMTFfield, 2, j1) = MTFG(2, j1)
                    Next

                End If

                ' Code 61 shows its result in Rout modally, in the same way as the geometrical
                ' branch.
                If EvalInterFace <> 7 Then
                    Me.Hide()
                    Me.Close()
                    Rout.MnuGraph.Visible = True
                    Rout.Copy.Visible = True
                    Rout.Owner = MIVIRO
                    Rout.ShowDialog()
                    MIVIRO.Enabled = False
                    If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
                End If
            End If
        End If
277:    RayInterFace = EvalInterFace
        Cursor.Current = Cursors.Default
    End Sub

End Class
