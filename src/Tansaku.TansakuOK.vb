' Validates the surface numbers and target values entered on this form, then runs one calculation
' chosen by DEFINI.Mokuteki and, in the zoom search, by DEFINI.Gunsu. Mode 1 runs the 2-, 3- or
' 4-group zoom-position search after checking that the group-end surfaces are in order, leave lens
' surfaces after them and are followed by index 1. Mode 2 computes paraxial data for a component
' with DEFINI.Nodp and draws the values as text on a bitmap shown in Kekka. Modes 3 and 4 run
' close-focus correction through DEFINI.Kuridasi and DEFINI.InnerFocus. A failed check shows an
' English or Japanese warning box, moves focus to the field at fault and ends the method, and the
' Finally block releases the drawing objects on every path.
Partial Friend Class Tansaku
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method runs in one pass: field checks first, then one branch picked by Mokuteki. Any
    ''' nonzero error code (ErrCoord, ErrNodp, ErrFocus) counts as failure. Input that matches no
    ''' branch does nothing; for example, Mokuteki = 1 with Gunsu = 2 and YugenFlag = 1 falls
    ''' through to the empty Else.
    ''' </summary>
    Private Sub TansakuOK()
        ' ErrCoord is a Short but is tested directly in If, so 0 passes and any other value fails.
        ' StartSurf and StopSurf hold the first and last surface of the component in modes 2 and
        ' 4.
        Dim ErrCoord, StartSurf, StopSurf As Short
        Dim ErrorText As String
        Dim ObjDist, HPrime As Double
        Dim ObjBeforeDiverge As Short
        Dim ObjImageDistance As Double

        ' These outputs are filled by DEFINI.Nodp in mode 2 and by DEFINI.Gauss in mode 4. Only
        ' the mode-2 values are drawn.
        Dim HschenkF, HschenkR As Double
        Dim FfF, FfR, BfF, BfR, Ep, Xpp As Double
        Dim ErrNodp As Short
        Dim Objectdistance, ImageDistance As Double
        Dim writing As String
        Dim ErrFocus As Short
        Dim PowerR, ThickR As Double

        ' This fixed 635×245 bitmap is the text canvas for mode 2. Finally does not dispose it,
        ' because mode 2 hands it to Kekka.Image, which keeps using it after the method returns.
        ' The last text line sits at 8 plus ten line heights, so a larger font or extra lines need
        ' a taller bitmap.
        Dim DrawBmp As New Bitmap(635, 245)
        Dim dc As Graphics = Graphics.FromImage(DrawBmp)

        dc.Clear(Color.White)

        Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim br As New SolidBrush(Color.Black)
        Dim strMs As String
        Dim strMsSize As New SizeF

        ' yoko is the x position and tate the y position passed to DrawString. dtate is the line
        ' height used for every line advance.
        Dim tate, yoko, tate0, tate1, dyoko As Single
        Dim dtate As Double

        ' A Return inside Try still runs Finally, so every early exit below releases dc, fnt and
        ' br.
        Try

        ' Each surface-number box is checked only while it is visible, so fields hidden in the
        ' current mode are skipped. The first argument to NbrCheck is 1, 2 or 3 for FcsNbr,
        ' BariNbr and CompeNbr in that order.
        If FcsNbr.Visible Then
            NbrCheck(1, ErrCoord)
            If ErrCoord Then
                FcsNbr.Focus()
                Return
            End If
        End If

        If BariNbr.Visible Then
            NbrCheck(2, ErrCoord)
            If ErrCoord Then
                BariNbr.Focus()
                Return
            End If
        End If

        If CompeNbr.Visible Then
            NbrCheck(3, ErrCoord)
            If ErrCoord Then
                CompeNbr.Focus()
                Return
            End If
        End If


        ' VB And evaluates all three tests. The 2- and 3-group searches require YugenFlag = 0, but
        ' the 4-group branch does not test it.
        If (DEFINI.Mokuteki = 1) And (DEFINI.Gunsu = 2) And (DEFINI.YugenFlag = 0) Then '2群系ズームポジション探索

            ' BariNbrV is the last surface of the front group. It must be at most Msurf - 2 so
            ' that surfaces remain for the rear group; with Msurf = 12, 10 passes and 11 is
            ' rejected.
            If DEFINI.BariNbrV > DEFINI.Msurf - 2 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid"
                    ErrorText = ErrorText + "（Rear-group is None）"
                    MsgBox(ErrorText, 48, "2-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "（後群のレンズがありません）"
                    MsgBox(ErrorText, 48, "2群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            End If

            ' The code requires Rn(n, 1) after the group's last surface to equal exactly 1, the
            ' index the messages call air. The compare is exact, so 1.0001 is rejected.
            If DEFINI.Rn(DEFINI.BariNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive Index of the last surface is not 1.0)"
                    MsgBox(ErrorText, 48, "2-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "2群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            End If

            ' Only zero is rejected here; a negative target focal length passes on to ZoomPosTan2.
            If DEFINI.ZtargetV = 0 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Target EFL is invalid" + vbCrLf
                    ErrorText = ErrorText + "(It should not be zero)"
                    MsgBox(ErrorText, 48, "2-group zoom lens")
                Else
                    ErrorText = "目標焦点距離が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（ゼロ値が指定されている）"
                    MsgBox(ErrorText, 48, "2群ズームポジション探索")
                End If
                Ztarget.Focus()
                Return
            End If

            dc.Clear(Color.White)

            DEFINI.ZoomPosTan2()
            Ztarget.Focus()

        ElseIf (DEFINI.Mokuteki = 1) And (DEFINI.Gunsu = 3) And (DEFINI.YugenFlag = 0) Then  '3群ズームポジション探索

            ' For three groups, FcsNbrV ends group 1 and BariNbrV ends group 2, and they must
            ' strictly increase. For example, 4 and 4 is rejected and focus goes to FcsNbr.
            If DEFINI.FcsNbrV >= DEFINI.BariNbrV Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid"
                    ErrorText = ErrorText + "(Last Surf Nbr of 1st-group should be smaller than Last Surf Nbr of 2nd-group)"
                    MsgBox(ErrorText, 48, "3-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "（第2群最終面は第1群最終面より後になければならない）"
                    MsgBox(ErrorText, 48, "3群ズームポジション探索")
                End If
                FcsNbr.Focus()
                Return
            End If

            If DEFINI.BariNbrV > DEFINI.Msurf - 2 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid."
                    ErrorText = ErrorText + "(3rd-group is none)"
                    MsgBox(ErrorText, 48, "3-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "（第2群の後にレンズがありません）"
                    MsgBox(ErrorText, 48, "3群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            End If

            ' Both group ends must be followed by index 1. Through ElseIf, only the first failing
            ' surface is reported, and focus moves to its own field.
            If DEFINI.Rn(DEFINI.FcsNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive Index of the last surface is not 1.0)"
                    MsgBox(ErrorText, 48, "3-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "3群ズームポジション探索")
                End If
                FcsNbr.Focus()
                Return
            ElseIf DEFINI.Rn(DEFINI.BariNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive Index of the last surface is not 1.0)"
                    MsgBox(ErrorText, 48, "3-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "3群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            End If

            If DEFINI.ZtargetV = 0 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Target EFL is invalid" + vbCrLf
                    ErrorText = ErrorText + "(It shoud not be zero.)"
                    MsgBox(ErrorText, 48, "3-group zoom lens")
                Else
                    ErrorText = "目標焦点距離が不適切です" + vbCrLf
                    ErrorText = ErrorText + "(ゼロ値が指定されている)"
                    MsgBox(ErrorText, 48, "3群ズームポジション探索")
                End If
                Ztarget.Focus()
                Return
            End If

            dc.Clear(Color.White)
            DEFINI.ZoomPosTan3()
            ' After the 3-group search, focus goes to BfGiven rather than Ztarget.
            BfGiven.Focus()

        ElseIf (DEFINI.Mokuteki = 1) And (DEFINI.Gunsu = 4) Then '4群ズームポジション探索

            ' For four groups, FcsNbrV < BariNbrV < CompeNbrV ≤ Msurf - 2 must hold. With Msurf =
            ' 15, the values 3, 7, 11 pass, while 3, 7, 14 fail the fourth-group check.
            If DEFINI.FcsNbrV >= DEFINI.BariNbrV Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid"
                    ErrorText = ErrorText + "(Last Surf Nbr of 1st group should be smaller than Last Surf Nbr of 2nd group)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "（第2群最終面は第1群最終面より後になければならない）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                FcsNbr.Focus()
                Return
            End If

            If DEFINI.BariNbrV >= DEFINI.CompeNbrV Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid"
                    ErrorText = ErrorText + "(Last Surf Nbr of 2nd group should be smaller than Last Surf Nbr of 3rd group)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "（第3群最終面は第2群最終面より後になければならない）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            End If

            If DEFINI.CompeNbrV > DEFINI.Msurf - 2 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid"
                    ErrorText = ErrorText + "(4th-group is None)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です"
                    ErrorText = ErrorText + "(第3群の後にレンズがありません)"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                CompeNbr.Focus()
                Return
            End If

            ' As in the 3-group case, the three group ends are checked in order, and only the
            ' first one not followed by index 1 is reported.
            If DEFINI.Rn(DEFINI.FcsNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive index of the Last Surface is not 1.0)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                FcsNbr.Focus()
                Return
            ElseIf DEFINI.Rn(DEFINI.BariNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive index of the Last surface is not 1.0)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                BariNbr.Focus()
                Return
            ElseIf DEFINI.Rn(DEFINI.CompeNbrV, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid" + vbCrLf
                    ErrorText = ErrorText + "(Refractive index of the Last surface is not 1.0)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（群間の屈折率が1でない）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                CompeNbr.Focus()
                Return
            End If

            ' A zero target focal length is rejected only while Ztarget is visible. When it is
            ' hidden, any ZtargetV goes through.
            If (Ztarget.Visible) And (DEFINI.ZtargetV = 0) Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Target EFL is invalid" + vbCrLf
                    ErrorText = ErrorText + "(It shoud not be zero.)"
                    MsgBox(ErrorText, 48, "4-group zoom lens")
                Else
                    ErrorText = "目標焦点距離が不適切です" + vbCrLf
                    ErrorText = ErrorText + "（ゼロ値が指定されている）"
                    MsgBox(ErrorText, 48, "4群ズームポジション探索")
                End If
                Ztarget.Focus()
                Return
            End If

            dc.Clear(Color.White)

            ' The visibility of ObjGiven selects the routine. When it is hidden, ZoomPosTan4 runs
            ' and focus goes to Ztarget; when it is shown, ZoomPosTan4A runs and focus goes to
            ' ObjGiven.
            If ObjGiven.Visible = False Then
                DEFINI.ZoomPosTan4()
                Ztarget.Focus()
                Return
            End If

            If ObjGiven.Visible = True Then
                DEFINI.ZoomPosTan4A()
                ObjGiven.Focus()
                Return
            End If

        ElseIf DEFINI.Mokuteki = 2 Then   '部分解析

            ' Mode 2 takes its component from BariNbrV to CompeNbrV. Unlike the zoom branches, a
            ' failed check here does not Return; it skips to the end of the If chain, and Finally
            ' then runs.
            StartSurf = DEFINI.BariNbrV
            StopSurf = DEFINI.CompeNbrV

            ' The start surface must come strictly before the stop surface, so 5 to 5 or 6 to 5 is
            ' rejected. The stop surface must also be followed by index 1.
            If (StartSurf > StopSurf) Or (StartSurf = StopSurf) Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Surface Number is invalid", 48, "Component Analysis")
                Else
                    MsgBox("面番号が不適切です", 48, "部分解析")
                End If
                BariNbr.Focus()
            ElseIf DEFINI.Rn(StopSurf, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Surface Number is invalid", 48, "Component Analysis")
                Else
                    MsgBox("面番号が不適切です", 48, "部分解析")
                End If
                CompeNbr.Focus()
            Else
                ' The object distance comes from ObjGivenV, and HPrime is passed to Nodp as 0.
                ObjDist = DEFINI.ObjGivenV
                HPrime = 0.0
                dc.Clear(Color.White)

                ' GrpAnaType 1, 2 and 3 map to 0, 1 and -1. Any other value leaves
                ' ObjBeforeDiverge at its Short default of 0, the same as type 1.
                If DEFINI.GrpAnaType = 1 Then ObjBeforeDiverge = 0
                If DEFINI.GrpAnaType = 2 Then ObjBeforeDiverge = 1
                If DEFINI.GrpAnaType = 3 Then ObjBeforeDiverge = -1

                ' Nodp receives the surface range, the mode flag, ObjDist and HPrime, and returns
                ' the paraxial values plus ErrNodp. On a nonzero ErrNodp only a message is shown,
                ' nothing is drawn, and Kekka keeps its previous image.
                DEFINI.Nodp(StartSurf, StopSurf, ObjBeforeDiverge, ObjDist, HPrime, HschenkF, HschenkR, FfF, BfF, Ep, Objectdistance, ImageDistance, Xpp, ObjImageDistance, ErrNodp)
                If ErrNodp <> 0 Then
                    If ComAnalysis.Language = "ENG" Then
                        strMs = " ??? Indeterminate"
                        MsgBox(strMs, MsgBoxStyle.OkOnly, "Conponent Analysis")
                    Else
                        strMs = "   ??? 解が求められません" + vbCrLf + "    データまたはリクエストを再検討して下さい"
                        MsgBox(strMs, MsgBoxStyle.OkOnly, "部分解析")
                    End If
                Else
                    ' The line height is measured once from a sample string in fnt. Every later
                    ' line advances by this height, so changing the font changes the spacing to
                    ' match.
                    strMsSize = dc.MeasureString("近軸諸値", fnt)
                    dtate = strMsSize.Height

                    yoko = 8
                    tate = 8

                    If ComAnalysis.Language = "ENG" Then
                        strMs = "Paraxial data for the indicated component"
                    Else
                        strMs = "部分系の近軸諸値"
                    End If

                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    ' Each value is turned into text by MojiForPri, with the same second argument,
                    ' 13, for every line.
                    writing = DEFINI.MojiForPri(HschenkF, 13)

                    ' The English labels are padded to equal length (23 characters before the
                    ' value), so the values start at the same character position.
                    If ComAnalysis.Language = "ENG" Then
                        strMs = "Front Principal Point: " + writing
                    Else
                        strMs = "  前側主点: " + writing
                    End If
                    yoko = 8
                    ' Advancing by two line heights leaves a blank line between the title and the
                    ' first value.
                    tate = tate + dtate * 2
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    writing = DEFINI.MojiForPri(HschenkR, 13)
                    If ComAnalysis.Language = "ENG" Then
                        strMs = " Back Principal Point: " + writing
                    Else
                        strMs = "  後側主点: " + writing
                    End If
                    yoko = 8
                    tate = tate + dtate
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    writing = DEFINI.MojiForPri(FfF, 13)
                    If ComAnalysis.Language = "ENG" Then
                        strMs = "          Front Focus: " + writing
                    Else
                        strMs = "  前側焦点: " + writing
                    End If
                    yoko = 8
                    tate = tate + dtate
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    writing = DEFINI.MojiForPri(BfF, 13)
                    If ComAnalysis.Language = "ENG" Then
                        strMs = "           Back Focus: " + writing
                    Else
                        strMs = "  後側焦点: " + writing
                    End If
                    yoko = 8
                    tate = tate + dtate
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    writing = DEFINI.MojiForPri(Ep, 13)
                    If ComAnalysis.Language = "ENG" Then
                        strMs = "               E.F.L.: " + writing
                    Else
                        strMs = "    E.F.L.: " + writing
                    End If
                    yoko = 8
                    tate = tate + dtate
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    writing = DEFINI.MojiForPri(Xpp, 13)

                    ' The bracketed lines mark, by GrpAnaType, which of magnification (1), object
                    ' distance (2) or image distance (3) gets the "Indicated" label. The other two
                    ' lines use plain labels padded to the same 27 characters.
                    If DEFINI.GrpAnaType = 1 Then
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[  Indicated Magnification]" + writing
                        Else
                            strMs = "[    指定横倍率]" + writing
                        End If
                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    Else
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[            Magnification]" + writing
                        Else
                            strMs = "[        横倍率]" + writing
                        End If
                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    End If

                    writing = DEFINI.MojiForPri(Objectdistance, 13)

                    If DEFINI.GrpAnaType = 2 Then
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[Indicated Object Distance]" + writing
                        Else
                            strMs = "[  指定物点距離]" + writing
                        End If
                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    Else
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[          Object Distance]" + writing
                        Else
                            strMs = "[      物点距離]" + writing
                        End If
                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    End If

                    writing = DEFINI.MojiForPri(ImageDistance, 13)

                    If DEFINI.GrpAnaType = 3 Then
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[ Indicated Image Distance]" + writing
                        Else
                            strMs = "[  指定像点距離]" + writing
                        End If
                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    Else
                        If ComAnalysis.Language = "ENG" Then
                            strMs = "[           Image Distance]" + writing
                        Else
                            strMs = "[      像点距離]" + writing
                        End If

                        yoko = 8
                        tate = tate + dtate
                        dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)
                    End If

                    ' The object-image distance is always drawn with a plain label.
                    writing = DEFINI.MojiForPri(ObjImageDistance, 13)

                    If ComAnalysis.Language = "ENG" Then
                        strMs = "[    Object-Image Distance]" + writing
                    Else
                        strMs = "[    物像間距離]" + writing
                    End If

                    yoko = 8
                    tate = tate + dtate
                    dc.DrawString(strMs, fnt, Brushes.Black, yoko, tate)

                    BariNbr.Focus()
                    ' This is the only place the bitmap is attached to Kekka. Any earlier failure
                    ' in mode 2 leaves Kekka's previous image in place.
                    Kekka.Image = DrawBmp
                End If
            End If

        ElseIf DEFINI.Mokuteki = 3 Then  '近距離補正（物体移動）

            dc.Clear(Color.White)
            ' Kuridasi reports failure through ErrFocus. On a nonzero value, the result image is
            ' removed and UpdateTh is hidden.
            DEFINI.Kuridasi(ErrFocus)
            If ErrFocus <> 0 Then
                Kekka.Image = Nothing
                UpdateTh.Visible = False
            End If

            Ztarget.Focus()

        ElseIf DEFINI.Mokuteki = 4 Then  '近距離補正（内部移動）

            ' Mode 4 reads the same two surface fields as mode 2 but applies stricter ranges.
            StartSurf = DEFINI.BariNbrV
            StopSurf = DEFINI.CompeNbrV

            ' With Msurf = 10, StopSurf may be at most 8, and StartSurf must be between 2 and
            ' StopSurf - 1. Keeping StartSurf ≥ 2 makes StartSurf - 1 a real surface for the Rn
            ' check that follows.
            If StartSurf < 2 Or StartSurf >= StopSurf Or DEFINI.Msurf - 1 <= StopSurf Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Surface Number is invalid", 48, "Finite Position( Move Inner Component)")
                Else
                    MsgBox("面番号が不適切です", 48, "近距離補正（内部移動）")
                End If
                BariNbr.Focus()
                Return
            End If

            ' The moving component must have index exactly 1 both before its first surface and
            ' after its last.
            If DEFINI.Rn(StartSurf - 1, 1) <> 1 Or DEFINI.Rn(StopSurf, 1) <> 1 Then
                If ComAnalysis.Language = "ENG" Then
                    ErrorText = "Surface Number is invalid " + vbCrLf
                    ErrorText = ErrorText + "(Refractive Index before or after the indicated component is not Air.)"
                    MsgBox(ErrorText, 48, "Finite Position(Move Inner Component)")
                Else
                    ErrorText = "面番号が不適切です" + vbCrLf
                    ErrorText = ErrorText + "(移動群の前後の屈折率が1.0でない)"
                    MsgBox(ErrorText, 48, "近距離補正（内部移動）")
                End If
                BariNbr.Focus()
                Return
            End If

            ' Gauss fills BfR, FfR, PowerR and ThickR for the component, and only PowerR is tested
            ' afterwards. A power of exactly zero is rejected, with focus going to BariNbr.
            DEFINI.Gauss(StartSurf, StopSurf, BfR, FfR, PowerR, ThickR)
            If PowerR = 0 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Surface Number is invalid (Power of the indicated component is zero)", 48, "Finite Position( Move Inner Component)")
                Else
                    MsgBox("面番号が不適切です（移動群のパワーがゼロ）", 48, "近距離補正（内部移動）")
                End If
                BariNbr.Focus()
                Return
            End If

            dc.Clear(Color.White)
            ' InnerFocus runs only after all checks pass. On a nonzero ErrFocus it is handled like
            ' mode 3: Kekka's image is cleared and UpdateTh is hidden.
            DEFINI.InnerFocus(ErrFocus)
            If ErrFocus <> 0 Then
                Kekka.Image = Nothing
                UpdateTh.Visible = False
            End If
            Ztarget.Focus()
        Else
        End If

        Finally
            ' The Graphics object, the font and the brush are released here on every path,
            ' including the early Returns.
            dc.Dispose()
            fnt.Dispose()
            br.Dispose()
        End Try

    End Sub

End Class
