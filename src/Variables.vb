' Maintains the shared list of optimization variables, where each slot from 1 to Nvariab pairs a
' surface number in jVariab with a two-letter code in VariabType (CV, TH, CC, AD, AE, AF, AG, N1,
' NV) and bounds in VariabLo and VariabUp. The Add, Change and Delete buttons check the edit
' fields against the surface data before editing these arrays: pickup and solve flags, the
' aspheric flag, the air medium, and the global index and Abbe limits. The Template menu builds a
' list from scratch. Each edit hides OptimHyouji, redraws the listing through VariabOut, then
' shows it again. Load locks the main window, and Close marks the affected cells in its lens grid.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Variables
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a starting variable list only when none exists, in three passes over the interior
    ''' surfaces: CV, then TH, then five aspheric entries for each aspheric surface. Entries are
    ''' numbered in pass order, so every CV entry comes before every TH entry. Reaching MaxVariab
    ''' ends the build early, and whatever was added so far is shown.
    ''' </summary>
    Private Sub TemplateVariable()
        Dim i As Short
        Dim j As Short
        Dim Tvtyp As String
        Dim tRN1, tRN2 As Double
        Dim iMsgText As String
        Dim NVblc As Integer

        ' A list that already holds entries is left untouched. The user must clear it or delete
        ' entries first, because the passes below assume numbering starts at 1.
        If Nvariab >= 1 Then
            ' Every message in this form uses the English text when Language is ENG and the
            ' Japanese text otherwise.
            If Language = "ENG" Then iMsgText = "This function works for the case no variable exists." _
            Else iMsgText = "この機能は、変数が既に存在している場合には使えません。"
            MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            VarTypComboBox.Focus()
            Exit Sub
        End If

        ' Nvariab is zero or negative at this point; forcing it to 0 makes the first entry land in
        ' slot 1.
        Nvariab = 0

        ' ★ 変数の定義(CV) :　面毎にチェック

        Tvtyp = "CV"
        ' Surface 0 and surface Msurf are excluded, matching the rule in AddButton_Click that CV
        ' may not be set on the object or image surface.
        For i = 1 To Msurf - 1
            ' Exit For, not Continue For, is used here. The first surface that fails a test ends
            ' the whole CV pass: its Rn(i - 1, 1) equals Rn(i, 1), its shape is picked up, or its
            ' curvature is solved. No later surface then gets a CV entry, even one that would
            ' qualify.
            If Rn(i - 1, 1) = Rn(i, 1) Then Exit For
            If PickCoef(i, 1) <> 0 Then Exit For
            If iSolvCv(i) <> 0 Then Exit For

            ' CV entries are created with both bounds 0.
            tRN1 = 0
            tRN2 = 0

            ' Capacity is checked before the count grows. The GoTo skips the remaining TH and
            ' aspheric passes but still reaches the display refresh.
            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                GoTo DispVariab
            End If

            Nvariab = Nvariab + 1
            ' Every per-variable array is resized in lockstep to the new count with Preserve, so
            ' earlier entries are kept. A new per-variable array must be added to each resize
            ' block in this file, or its bound will lag behind Nvariab.
            ReDim Preserve VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
            ReDim Preserve GlobalBestC(Nvariab)
            ReDim Preserve VariabType(Nvariab), jVariab(Nvariab)
            ReDim Preserve VariabLo(Nvariab), VariabUp(Nvariab)
            ReDim Preserve VariabLoT(Nvariab), VariabUpT(Nvariab)
            ReDim Preserve VariabDeriv(Nvariab), VariabDerivT(Nvariab)
            ReDim Preserve VariabTemp(Nvariab)

            ' jVariab records the surface number and VariabType the two-letter code.
            ' EditingVariable, CloseButton_Click and the duplicate checks read both back.
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2
        Next i

        '★ 変数の定義(TH) :　面毎にチェック

        Tvtyp = "TH"
        ' Unlike the CV pass, there is no test for equal Rn values here. The pass stops at the
        ' first surface whose thickness is picked up (PickCoef column 2) or solved.
        For i = 1 To Msurf - 1
            If PickCoef(i, 2) <> 0 Then Exit For
            If iSolvTh(i) <> 0 Then Exit For


            ' Bounds follow the sign of the current thickness. The test (Math.Abs(Rn(i, 1)) - 1) <
            ' 1.0E-06 is true whenever the magnitude of Rn is below 1 + 1.0E-06. Example: Th = 5
            ' with Rn = 1.5 gives 0.5, so the test is false and the range is 0.1 to 1000. With Rn
            ' = 1.0 the test is true, and the upper bound drops to 100.
            If Th(i) > 0 Then
                tRN1 = 0.1
                tRN2 = 1000
                If (Math.Abs(Rn(i, 1)) - 1) < 1.0E-06 Then tRN2 = 100
            ElseIf Th(i) < 0 Then
                ' A negative thickness mirrors the positive range, giving -1000 to -0.1.
                tRN1 = -1000
                tRN2 = -0.1
                ' With a negative thickness and this index test true, the range becomes -100 to
                ' -0.1.
                If (Math.Abs(Rn(i, 1)) - 1) < 1.0E-06 Then tRN1 = -100
            Else
                ' A zero thickness opens the range from 0 toward the sign of Rn(i, 1). The span is
                ' 1000 when the magnitude test holds and 100 otherwise. Example: Rn = -1 gives
                ' Math.Abs(-1) - 1 = 0, so the test is true, Rn is not positive, and the range is
                ' -1000 to 0. Rn = 1.6 gives 0.6, so the test is false and the range is 0 to 100.
                If (Math.Abs(Rn(i, 1)) - 1) < 1.0E-06 Then
                    If Rn(i, 1) > 0 Then
                        tRN1 = 0
                        tRN2 = 1000
                    Else
                        tRN1 = -1000
                        tRN2 = 0
                    End If
                Else
                    If Rn(i, 1) > 0 Then
                        tRN1 = 0
                        tRN2 = 100
                    Else
                        tRN1 = -100
                        tRN2 = 0
                    End If
                End If
            End If

            ' Same capacity rule as the CV pass: stop all passes and go straight to the display
            ' refresh.
            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                GoTo DispVariab
            End If

            Nvariab = Nvariab + 1
            ReDim Preserve VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
            ReDim Preserve GlobalBestC(Nvariab)
            ReDim Preserve VariabType(Nvariab), jVariab(Nvariab)
            ReDim Preserve VariabLo(Nvariab), VariabUp(Nvariab)
            ReDim Preserve VariabLoT(Nvariab), VariabUpT(Nvariab)
            ReDim Preserve VariabDeriv(Nvariab), VariabDerivT(Nvariab)
            ReDim Preserve VariabTemp(Nvariab)

            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2
        Next i


        '★ 変数の定義(各面、順不同): 

        For i = 1 To Msurf - 1
            ' Tvtyp is reset on each iteration because the body below changes it to AD, AE, AF and
            ' AG.
            Tvtyp = "CC"
            ' This pass uses Continue For, unlike the first two. A surface that fails a test is
            ' only skipped, and later aspheric surfaces are still considered. IASPV(i) = 0 marks a
            ' surface that the Add checks treat as not aspheric.
            If Rn(i - 1, 1) = Rn(i, 1) Then Continue For
            If IASPV(i) = 0 Then Continue For
            If PickCoef(i, 1) <> 0 Then Continue For
            If iSolvCv(i) <> 0 Then Continue For


            ' All five entries of a surface share these zero bounds.
            tRN1 = 0
            tRN2 = 0

            ' Room for this surface's five entries is reserved in one resize before the count
            ' grows. Example: with Nvariab = 4, the arrays are sized to 9 and entries 5 to 9 are
            ' filled below. If capacity stops the pass partway, the arrays keep this larger bound
            ' while Nvariab stays smaller.
            NVblc = Nvariab + 5

            ReDim Preserve VariabX(NVblc), VariabXL(NVblc), GeC(NVblc), BestC(NVblc)
            ReDim Preserve GlobalBestC(NVblc)
            ReDim Preserve VariabType(NVblc), jVariab(NVblc)
            ReDim Preserve VariabLo(NVblc), VariabUp(NVblc)
            ReDim Preserve VariabLoT(NVblc), VariabUpT(NVblc)


            ReDim Preserve VariabDeriv(NVblc), VariabDerivT(NVblc)

            ReDim Preserve VariabTemp(NVblc)

            ' Each of the five entries is checked against MaxVariab. Exit For ends the whole pass,
            ' including the remaining types for this surface, and control falls through to
            ' DispVariab.
            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit For
            End If

            Nvariab = Nvariab + 1
            ' The count is incremented before writing, so the new entry occupies slot Nvariab
            ' inside the block reserved above.
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2

            '       AD

            Tvtyp = "AD"

            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit For
            End If

            Nvariab = Nvariab + 1
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2


            '           AE

            Tvtyp = "AE"

            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit For
            End If

            Nvariab = Nvariab + 1
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2

            '           AF

            Tvtyp = "AF"

            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit For
            End If

            Nvariab = Nvariab + 1
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2


            '           AG

            Tvtyp = "AG"

            If Nvariab >= MaxVariab Then
                If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
                Else iMsgText = "変数の数が制限を超えます。"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit For
            End If

            Nvariab = Nvariab + 1
            jVariab(Nvariab) = i
            VariabType(Nvariab) = Tvtyp
            VariabLo(Nvariab) = tRN1
            VariabUp(Nvariab) = tRN2

        Next i

' Reached either at the end of the passes or through GoTo on overflow. OptimHyouji is hidden while
' VariabOut rewrites the listing and is shown again afterwards. Add, Change and Delete use the
' same sequence.
DispVariab:
        OptimHyouji.Hide()

        Call VariabOut()

        OptimHyouji.Show()

    End Sub


    ''' <summary>
    ''' Copies entry iNbr into the edit fields so it can be changed or deleted. MsgDisp = 1 shows
    ''' messages for an empty list or an out-of-range number; 0 suppresses them, which is how
    ''' VariabNbrBox_Leave calls it. The surface-range message below is shown regardless of MsgDisp.
    ''' </summary>
    Private Sub EditingVariable(ByVal iNbr As Short,
                                ByVal MsgDisp As Short)
        Dim i, jSurf As Short
        Dim VTyp As String
        Dim MinVV As Double
        Dim MaxVV As Double
        Dim iMsgText As String


        ' An empty or negative count leaves nothing to load. Focus returns to VariabNbrBox so the
        ' number can be retyped.
        If Nvariab <= 0 Then
            If Language = "ENG" Then iMsgText = "Variables not found." _
            Else iMsgText = "変数が有りません"
            If MsgDisp = 1 Then MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            VariabNbrBox.Focus()
            Exit Sub
        End If

        ' Valid numbers run from 1 to Nvariab; slot 0 of the arrays is never offered as a
        ' variable. Example: with three entries, 0 and 4 are refused.
        If iNbr < 1 Or iNbr > Nvariab Then
            If MsgDisp = 1 Then
                If Language = "ENG" Then MsgBox("Variable number is out of range.", MsgBoxStyle.OkOnly, AppName) _
                Else MsgBox("範囲外の変数番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            End If
            VariabNbrBox.Focus()
            Exit Sub
        End If

        i = iNbr
        jSurf = jVariab(i)
        VTyp = VariabType(i)
        MinVV = VariabLo(i)
        MaxVV = VariabUp(i)

        ' Checks the stored surface number against the current range 0 to Msurf before the Rn
        ' lookup below uses it.
        If jSurf < 0 Or jSurf > Msurf Then
            If Language = "ENG" Then MsgBox("Variable number is out of range.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("範囲外の変数番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If


        ' Add and Change store N1 entries negated and swapped when Rn(jSurf, 1) is negative. This
        ' step undoes that, so the user sees the positive form. Example: stored -1.9 and -1.4 are
        ' shown as 1.4 and 1.9.
        If VTyp = "N1" Then
            If Rn(jSurf, 1) < 0 Then
                MinVV = -VariabUp(i)
                MaxVV = -VariabLo(i)
            End If
        End If

        ' The inner Format gives the integer text, and the outer @ mask right-aligns it in six
        ' characters.
        SurfNbrBox.Text = VB6.Format(VB6.Format(jSurf, "0"), "@@@@@@")
        ' Maps the code to the combo item at the fixed position where Variables_Load inserted it,
        ' from 0 for CV to 8 for NV. An unknown code leaves the combo text unchanged.
        If VTyp = "CV" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(0)
        ElseIf VTyp = "TH" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(1)
        ElseIf VTyp = "CC" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(2)
        ElseIf VTyp = "AD" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(3)
        ElseIf VTyp = "AE" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(4)
        ElseIf VTyp = "AF" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(5)
        ElseIf VTyp = "AG" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(6)
        ElseIf VTyp = "N1" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(7)
        ElseIf VTyp = "NV" Then
            VarTypComboBox.Text = VarTypComboBox.Items.Item(8)
        End If

        ' This display rule is shared with the Leave and KeyPress handlers. Zero is shown in fixed
        ' form, and magnitudes of 100000 or more or below 0.00001 in exponent form. All other
        ' values get six decimals. Example: 0.000005 becomes 5.000000E-06 and 1234.5 becomes
        ' 1234.500000, and the mask then right-aligns the result in 16 characters.
        If MinVV = 0 Then
            VariabLoBox.Text = VB6.Format(MinVV, "0.000000")
        ElseIf Math.Abs(MinVV) >= 100000 Or Math.Abs(MinVV) < 0.00001 Then
            VariabLoBox.Text = VB6.Format(MinVV, "0.000000E+00")
        Else
            VariabLoBox.Text = VB6.Format(MinVV, "0.000000")
        End If
        VariabLoBox.Text = VB6.Format(VariabLoBox.Text, "@@@@@@@@@@@@@@@@")

        ' The upper bound uses the same formatting rule.
        If MaxVV = 0 Then
            VariabUpBox.Text = VB6.Format(MaxVV, "0.000000")
        ElseIf Math.Abs(MaxVV) >= 100000 Or Math.Abs(MaxVV) < 0.00001 Then
            VariabUpBox.Text = VB6.Format(MaxVV, "0.000000E+00")
        Else
            VariabUpBox.Text = VB6.Format(MaxVV, "0.000000")
        End If
        VariabUpBox.Text = VB6.Format(VariabUpBox.Text, "@@@@@@@@@@@@@@@@")


    End Sub


    ''' <summary>
    ''' Appends a new entry from the edit fields. The checks run in this order: capacity, surface
    ''' range, type-specific rules, duplicate surface and type, bound order, then the N1 or NV
    ''' global limits. The first failure shows a message, moves focus and returns with nothing
    ''' changed. The arrays grow only when every check passes.
    ''' </summary>
    Private Sub AddButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddButton.Click
        Dim jSurf, i As Short
        Dim VT As String
        Dim iMsgText As String
        Dim iV, iX As Short
        Dim IsoB, IsoA As Boolean
        Dim MinVV As Double
        Dim MaxVV As Double

        ' Capacity is checked before any field is read, since appending is the only action here
        ' that needs a free slot.
        If Nvariab >= MaxVariab Then
            If Language = "ENG" Then iMsgText = "Number of variables exceeds the limit." _
            Else iMsgText = "変数の数が制限を超えるので追加できません"
            MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            VarTypComboBox.Focus()
            Exit Sub
        End If

        ' Val reads the leading number, so blank or non-numeric text becomes 0, the object
        ' surface. That value passes the range test and is then judged by the type rules.
        jSurf = Val(SurfNbrBox.Text)
        If jSurf < 0 Or jSurf > Msurf Then
            If Language = "ENG" Then MsgBox("Surface number is out of range.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("範囲外の面番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If

        ' The combo text is matched against the item strings by position. Inside each branch, VT
        ' is replaced by the two-letter code.
        VT = VarTypComboBox.Text

        ' CV is refused on the object and image surfaces, on a surface whose shape is picked up
        ' (PickCoef column 1), and on one whose curvature is solved.
        If VT = VB6.GetItemString(VarTypComboBox, 0) Then
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "CV for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(CV)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "CV"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "CV for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "CVを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If

            If iSolvCv(jSurf) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "CV for this surface is defined by Solve Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面の曲率半径はソルブ指定で決定されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 1) Then
            VT = "TH"
            If PickCoef(jSurf, 2) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "TH for this surface is defined by Pickup Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面間隔はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            If iSolvTh(jSurf) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "TH for this surface is defined by Solve Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面間隔はソルブ指定で決定されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 2) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, CC cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "CCを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "CC for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(CC)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "CC"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "CC for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "CCを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 3) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AD cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "ADを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AD for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(AD)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "AD"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AD for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "ADを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 4) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AE cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AEを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AE for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAEを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "AE"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AE for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AEを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 5) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AF cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AFを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AF for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAFを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "AF"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AF for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AFを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 6) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AG cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AGを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AG for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAGを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            VT = "AG"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AG for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AGを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 7) Then
            If Math.Abs(Rn(jSurf, 1) - 1) < 0.00001 Then
                If Language = "ENG" Then iMsgText = "N1 for Air Surface cannot be set as variable." _
                Else iMsgText = "空気媒質面の屈折率N1を変数にはできません"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            VT = "N1"
            If PickCoef(jSurf, 3) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This Glass medium is defined by Piclup Option."
                    iMsgText += vbCrLf + "N1 for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の硝材はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "屈折率N1を変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf VT = VB6.GetItemString(VarTypComboBox, 8) Then
            If Math.Abs(Rn(jSurf, 1) - 1) < 0.00001 Then
                If Language = "ENG" Then iMsgText = "NV for Air Surface cannot be set as variable." _
                Else iMsgText = "空気媒質面のアッベ数NVを変数にはできません"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            VT = "NV"
            If PickCoef(jSurf, 3) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This Glass medium is defined by Piclup Option."
                    iMsgText += vbCrLf + "NV for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の硝材はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "アッベ数NVを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        End If

        ' Rejects a second entry with the same surface and the same code. One surface may still
        ' carry several entries of different types, such as CV and TH.
        If Nvariab >= 1 Then
            For iX = 1 To Nvariab
                If jSurf = jVariab(iX) And VT = VariabType(iX) Then
                    If Language = "ENG" Then
                        iMsgText = "Variable with the same surface number and the same type already exist."
                        iMsgText += vbCrLf + "It is not added."
                    Else
                        iMsgText = "面番号と変数タイプが同じ変数が既にあります。 "
                        iMsgText += vbCrLf + "追加できません。 "
                    End If
                    MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                    SurfNbrBox.Focus()
                    Exit Sub
                End If
            Next iX
        End If

        ' Bounds are read with Val, so blank fields give 0. Equal bounds pass the order check;
        ' only a lower bound above the upper bound is refused.
        MinVV = Val(VariabLoBox.Text)
        MaxVV = Val(VariabUpBox.Text)

        If MaxVV < MinVV Then
            If Language = "ENG" Then MsgBox("Minimum value is larger than maximum value.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("下限値が上限値より大きく指定されました", MsgBoxStyle.OkOnly, AppName)
            VariabLoBox.Focus()
            Exit Sub
        End If

        ' N1 bounds must lie within RNmin to RNmax, and NV bounds within NVmin to NVmax. The check
        ' uses the values as typed, before the sign flip below, so the limits are compared against
        ' positive values.
        If VT = "N1" Then
            If MinVV < RNmin Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for refractive index is" _
                    + VB6.Format(RNmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(RNmax, "0.00") + "")
                Else
                    MsgBox("屈折率制約の下限は " + VB6.Format(RNmin, "0.00") _
                    + "、上限は " + VB6.Format(RNmax, "0.00") + "です。")
                End If
                VariabLoBox.Focus()
                Exit Sub
            ElseIf MaxVV > RNmax Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for N1 is" _
                    + VB6.Format(RNmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(RNmax, "0.00") + "")
                Else
                    MsgBox("屈折率制約の下限は " + VB6.Format(RNmin, "0.00") _
                    + "、上限は " + VB6.Format(RNmax, "0.00") + "です。")
                End If
                VariabUpBox.Focus()
                Exit Sub
            End If
        End If


        If VT = "NV" Then
            If MinVV < NVmin Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for NV is" _
                    + VB6.Format(NVmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(NVmax, "0.00") + "")
                Else
                    MsgBox("アッベ数制約の下限は " + VB6.Format(NVmin, "0.00") _
                    + "、上限は " + VB6.Format(NVmax, "0.00") + "です。")
                End If
                VariabLoBox.Focus()
                Exit Sub

            ElseIf MaxVV > NVmax Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for NV is" _
                    + VB6.Format(NVmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(NVmax, "0.00") + "")
                Else
                    MsgBox("アッベ数制約の下限は " + VB6.Format(NVmin, "0.00") _
                    + "、上限は " + VB6.Format(NVmax, "0.00") + "です。")
                End If
                VariabUpBox.Focus()
                Exit Sub
            End If
        End If

        ' The new entry always goes at the end, so existing entries keep the numbers shown in the
        ' listing.
        Nvariab = Nvariab + 1
        ReDim Preserve VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
        ReDim Preserve GlobalBestC(Nvariab)
        ReDim Preserve VariabType(Nvariab), jVariab(Nvariab)
        ReDim Preserve VariabLo(Nvariab), VariabUp(Nvariab)
        ReDim Preserve VariabLoT(Nvariab), VariabUpT(Nvariab)
        ReDim Preserve VariabDeriv(Nvariab), VariabDerivT(Nvariab)
        ReDim Preserve VariabTemp(Nvariab)

        jVariab(Nvariab) = jSurf
        VariabType(Nvariab) = VT
        VariabLo(Nvariab) = MinVV
        VariabUp(Nvariab) = MaxVV

        If VT = "N1" Then
            '硝材制約が破綻する負の下限、上限がないこと
            If Rn(jSurf, 1) < 0 Then
                ' On a surface with negative Rn(jSurf, 1), the bounds are negated and swapped so
                ' Lo stays below Up. Example: typed 1.4 and 1.9 are stored as -1.9 and -1.4.
                ' EditingVariable reverses this for display.
                VariabLo(Nvariab) = -MaxVV
                VariabUp(Nvariab) = -MinVV
            End If

        End If

        ' Refreshes the listing with the same hide, VariabOut, show sequence as the template.
        OptimHyouji.Hide()

        Call VariabOut()

        OptimHyouji.Show()

    End Sub

    ''' <summary>
    ''' Arrow-key navigation among the buttons: Up goes to VariabUpBox and Right to DelButton. Down
    ''' and Left leave focus where it is.
    ''' </summary>
    Private Sub AddButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabUpBox.Focus()
            Exit Sub
        End If

        If KeyCode = System.Windows.Forms.Keys.Down Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Right Then DelButton.Focus()
        If KeyCode = System.Windows.Forms.Keys.Left Then Exit Sub
    End Sub

    ''' <summary>
    ''' Overwrites entry iV, taken from VariabNbrBox, with the surface, type and bounds in the edit
    ''' fields. The validation repeats AddButton_Click with two differences. Capacity is not
    ''' checked, since the count does not change. The duplicate test also ignores a match with entry
    ''' iV itself.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeButton.Click
        Dim jSurf, iV, iX As Short
        Dim tmpstn As Short
        Dim TVT As String
        Dim iMsgText As String

        Dim MinVV, MaxVV As Double

        ' A change needs at least one existing entry to target.
        If Nvariab <= 0 Then
            If Language = "ENG" Then iMsgText = "No Vriable is defined." _
            Else iMsgText = "変数が有りません"
            MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If

        ' Entry numbers run from 1 to Nvariab, as in EditingVariable.
        iV = Val(VariabNbrBox.Text)
        If iV < 1 Or iV > Nvariab Then
            If Language = "ENG" Then MsgBox("Variable number is out of range.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("範囲外の変数番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            VariabNbrBox.Focus()
            Exit Sub
        End If

        jSurf = Val(SurfNbrBox.Text)
        If jSurf < 0 Or jSurf > Msurf Then
            If Language = "ENG" Then MsgBox("Surface number is out of range.", MsgBoxStyle.OkOnly, AppName) _
             Else MsgBox("範囲外の面番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If

        TVT = VarTypComboBox.Text


        ' The type rules mirror AddButton_Click branch for branch. A rule change in one handler
        ' needs the same change in the other.
        If TVT = VB6.GetItemString(VarTypComboBox, 0) Then
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "CV for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(CV)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "CV"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "CV for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "CVを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If

            If iSolvCv(jSurf) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "CV for this surface is defined by Solve Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面の曲率半径はソルブ指定で決定されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If

        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 1) Then
            TVT = "TH"
            If PickCoef(jSurf, 2) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "TH for this surface is defined by Pickup Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面間隔はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            If iSolvTh(jSurf) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "TH for this surface is defined by Solve Option."
                    iMsgText += vbCrLf + "It cannot be set as variable."
                Else
                    iMsgText = "この面間隔はソルブ指定で決定されています。"
                    iMsgText += vbCrLf + "変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 2) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, CC cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "CCを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "CC for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(CC)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "CC"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "CC for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "CCを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 3) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AD cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "ADを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AD for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面の曲率(AD)を変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "AD"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AD for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "ADを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 4) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AE cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AEを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AE for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAEを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "AE"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AE for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AEを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 5) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AF cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AFを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AF for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAFを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "AF"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AF for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AFを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 6) Then
            If IASPV(jSurf) = 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface is not designated as Aspheric Surface."
                    iMsgText += vbCrLf + "Then, AG cannot be set as variable."
                Else
                    iMsgText = "非球面に指定されていない面に対して" + vbCrLf
                    iMsgText += "AGを変数に採ることはできません｡ "
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            If jSurf = 0 Or jSurf = Msurf Then
                If Language = "ENG" Then iMsgText = "AG for Object surface or Image surface cannot be set as variable." _
                Else iMsgText = "物体面、像面のAGを変数に採ることはできません｡ "
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                VarTypComboBox.Focus()
                Exit Sub
            End If
            TVT = "AG"
            If PickCoef(jSurf, 1) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This surface shape is defined by Piclup Option."
                    iMsgText += vbCrLf + "AG for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の面形状はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "AGを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 7) Then
            If Math.Abs(Rn(jSurf, 1) - 1) < 0.00001 Then
                If Language = "ENG" Then iMsgText = "N1 for Air Surface cannot be set as variable." _
                Else iMsgText = "空気媒質面の屈折率N1を変数にはできません"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            TVT = "N1"
            If PickCoef(jSurf, 3) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This Glass medium is defined by Piclup Option."
                    iMsgText += vbCrLf + "N1 for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の硝材はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "屈折率N1を変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        ElseIf TVT = VB6.GetItemString(VarTypComboBox, 8) Then
            If Math.Abs(Rn(jSurf, 1) - 1) < 0.00001 Then
                If Language = "ENG" Then iMsgText = "NV for Air Surface cannot be set as variable." _
                Else iMsgText = "空気媒質面のアッベ数NVを変数にはできません"
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
            TVT = "NV"
            If PickCoef(jSurf, 3) <> 0 Then
                If Language = "ENG" Then
                    iMsgText = "This Glass medium is defined by Piclup Option."
                    iMsgText += vbCrLf + "NV for this surface cannot be set as variable."
                Else
                    iMsgText = "この面の硝材はピックアップ指定で定義されています。"
                    iMsgText += vbCrLf + "アッベ数NVを変数として採用できません。"
                End If
                MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                SurfNbrBox.Focus()
                Exit Sub
            End If
        End If

        ' Finds the first entry with the same surface and code as the edited values; tmpstn stays
        ' 0 when there is none.
        If Nvariab >= 1 Then
            tmpstn = 0
            For iX = 1 To Nvariab
                If jSurf = jVariab(iX) And TVT = VariabType(iX) Then
                    tmpstn = iX
                    Exit For
                End If
            Next iX
        End If
        ' A match is a conflict only when it belongs to another entry. Example: entry 3 is surface
        ' 2 CV. Changing entry 3's bounds passes, but turning entry 5 into surface 2 CV is
        ' refused, and the message names entry 3.
        If tmpstn <> 0 And tmpstn <> iV Then
            If Language = "ENG" Then
                iMsgText = "Variable with the same surface number and the same type already exist."
                iMsgText = iMsgText + vbCrLf + "(Variable Nbr " + CStr(tmpstn) _
                    + ") It is overlapped, then not changed."
            Else
                iMsgText = "面番号と変数タイプが同じ変数が既にあり（変数番号" + _
                    CStr(tmpstn) + "）重複します。" + vbCrLf + "変更できません。"
            End If
            MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If

        ' Bounds are read and ordered by the same rule as in AddButton_Click.
        MinVV = Val(VariabLoBox.Text)
        MaxVV = Val(VariabUpBox.Text)

        If MaxVV < MinVV Then
            If Language = "ENG" Then MsgBox("Minimum value is larger than maximum value.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("下限値が上限値より大きく指定されました", MsgBoxStyle.OkOnly, AppName)
            VariabLoBox.Focus()
            Exit Sub
        End If

        ' Global index and Abbe limits are checked on the typed values, before the sign flip.
        If TVT = "N1" Then
            If MinVV < RNmin Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for refractive index is" _
                    + VB6.Format(RNmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(RNmax, "0.00") + "")
                Else
                    MsgBox("屈折率制約の下限は " + VB6.Format(RNmin, "0.00") _
                    + "、上限は " + VB6.Format(RNmax, "0.00") + "です。")
                End If
                VariabLoBox.Focus()
                Exit Sub
            ElseIf MaxVV > RNmax Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for N1 is" _
                    + VB6.Format(RNmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(RNmax, "0.00") + "")
                Else
                    MsgBox("屈折率制約の下限は " + VB6.Format(RNmin, "0.00") _
                    + "、上限は " + VB6.Format(RNmax, "0.00") + "です。")
                End If
                VariabUpBox.Focus()
                Exit Sub
            End If
        End If


        If TVT = "NV" Then
            If MinVV < NVmin Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for NV is" _
                    + VB6.Format(NVmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(NVmax, "0.00") + "")
                Else
                    MsgBox("アッベ数制約の下限は " + VB6.Format(NVmin, "0.00") _
                    + "、上限は " + VB6.Format(NVmax, "0.00") + "です。")
                End If
                VariabLoBox.Focus()
                Exit Sub

            ElseIf MaxVV > NVmax Then
                If Language = "ENG" Then
                    MsgBox("Minimum boundary for NV is" _
                    + VB6.Format(NVmin, "0.00") + ", and maximum boundary is " _
                    + VB6.Format(NVmax, "0.00") + "")
                Else
                    MsgBox("アッベ数制約の下限は " + VB6.Format(NVmin, "0.00") _
                    + "、上限は " + VB6.Format(NVmax, "0.00") + "です。")
                End If
                VariabUpBox.Focus()
                Exit Sub
            End If
        End If

        ' The entry is replaced in place. No resize is needed because the count is unchanged, and
        ' the other per-variable arrays keep whatever they held for this slot.
        tmpstn = iV
        jVariab(tmpstn) = jSurf
        VariabType(tmpstn) = TVT
        VariabLo(tmpstn) = MinVV
        VariabUp(tmpstn) = MaxVV

        ' Applies the same negation and swap as AddButton_Click for a negative Rn(jSurf, 1).
        If TVT = "N1" Then
            If Rn(jSurf, 1) < 0 Then
                VariabLo(tmpstn) = -MaxVV
                VariabUp(tmpstn) = -MinVV
            End If
        End If

        OptimHyouji.Hide()

        Call VariabOut()

        OptimHyouji.Show()

    End Sub

    ''' <summary>
    ''' Up goes to VariabUpBox, Right to CloseButton and Left to DelButton; Down does nothing.
    ''' </summary>
    Private Sub ChangeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ChangeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabUpBox.Focus()
            Exit Sub
        End If

        If KeyCode = System.Windows.Forms.Keys.Down Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Right Then CloseButton.Focus()
        If KeyCode = System.Windows.Forms.Keys.Left Then DelButton.Focus()
    End Sub

    ''' <summary>
    ''' Writes the variable list back to the main lens grid before closing. Every V marker in grid
    ''' columns 1, 3 and 5 is cleared for rows 0 to Msurf. Each entry then sets V again on its
    ''' surface's row: CV and CC to AG in column 1, TH in column 3, and N1 and NV in column 5. Cells
    ''' holding anything other than exactly V are left alone.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Dim jSurf, iG, iV, VVV As Short
        Dim VTP As String

        For iG = 0 To Msurf
            If MIVIRO.Lens(1, iG).Value = "V" Then MIVIRO.Lens(1, iG).Value = " "
            If MIVIRO.Lens(3, iG).Value = "V" Then MIVIRO.Lens(3, iG).Value = " "
            If MIVIRO.Lens(5, iG).Value = "V" Then MIVIRO.Lens(5, iG).Value = " "
        Next iG

        ' With no entries, these columns end with no V markers.
        If Nvariab > 0 Then
            ' The loop includes slot 0. That slot marks a cell only if VariabType(0) holds one of
            ' the codes.
            For iV = 0 To Nvariab
                jSurf = jVariab(iV)
                VTP = VariabType(iV)
                If VTP = "CV" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "CC" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "AD" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "AE" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "AF" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "AG" Then
                    MIVIRO.Lens(1, jSurf).Value = "V"
                ElseIf VTP = "TH" Then
                    MIVIRO.Lens(3, jSurf).Value = "V"
                ElseIf VTP = "N1" Then
                    MIVIRO.Lens(5, jSurf).Value = "V"
                ElseIf VTP = "NV" Then
                    MIVIRO.Lens(5, jSurf).Value = "V"
                End If
            Next iV
        End If
        ' After closing, OptimHyouji is closed. The main window is enabled, and the drawing window
        ' too when LensDrawnFlag is 1. Variables_FormClosed repeats these steps.
        Me.Close()
        OptimHyouji.Close()
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
    End Sub

    ''' <summary>
    ''' Up goes to VariabUpBox and Left to ChangeButton; Down and Right do nothing.
    ''' </summary>
    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabUpBox.Focus()
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.Down Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Right Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Left Then ChangeButton.Focus()
    End Sub

    ''' <summary>
    ''' Removes the entry numbered in VariabNbrBox and moves each later entry down by one. A CV
    ''' entry cannot be removed while the same surface still has a CC, AD, AE, AF or AG entry; those
    ''' must be deleted first.
    ''' </summary>
    Private Sub DelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DelButton.Click
        ' (Click event procedure)
        Dim i As Short
        Dim NumOfVariab As Short
        Dim iV As Short
        Dim jSurf As Short
        Dim iMsgText As String


        If Nvariab <= 0 Then
            If Language = "ENG" Then iMsgText = "Variable not found." _
            Else iMsgText = "変数が有りません"
            MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
            SurfNbrBox.Focus()
            Exit Sub
        End If

        ' Val on blank text gives 0, which the range test refuses.
        NumOfVariab = Val(VariabNbrBox.Text)

        If NumOfVariab < 1 Or NumOfVariab > Nvariab Then
            If Language = "ENG" Then MsgBox("Variable number is out of range.", MsgBoxStyle.OkOnly, AppName) _
            Else MsgBox("範囲外の変数番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            VariabNbrBox.Focus()
            Exit Sub
        End If

        ' The surface of the entry being removed, used by the CV check below.
        jSurf = jVariab(NumOfVariab)

        ' Only deleting a CV entry is restricted. Deleting any other type never checks the
        ' remaining entries.
        If VariabType(NumOfVariab) = "CV" Then

            For iV = 1 To Nvariab
                Dim tempVT As String
                tempVT = VariabType(iV)
                If jVariab(iV) = jSurf Then
                    If (tempVT = "CC" Or tempVT = "AD" Or tempVT = "AE" Or tempVT = "AF" Or tempVT = "AG") Then
                        If Language = "ENG" Then
                            iMsgText = "Delete Variable CC,AD,AE,AF preceding CV."
                        Else
                            iMsgText = "CVの削除には、該当面の変数CC,AD,AE,AFを先に削除しておくことが必要です"
                        End If
                        MsgBox(iMsgText, MsgBoxStyle.OkOnly, AppName)
                        VariabNbrBox.Focus()
                        Exit Sub
                    End If
                End If
            Next iV

        End If

        ' The count is decremented before the shift, so the loop below runs only up to the new
        ' last slot.
        Nvariab = Nvariab - 1

        ' When the last remaining entry is removed, no shift is needed. The arrays shrink to slot
        ' 0 only, and the listing is redrawn without hiding OptimHyouji.
        If Nvariab <= 0 Then

            VariabNbrBox.Focus()
            ReDim Preserve VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
            ReDim Preserve GlobalBestC(Nvariab)
            ReDim Preserve VariabType(Nvariab), jVariab(Nvariab)
            ReDim Preserve VariabLo(Nvariab), VariabUp(Nvariab)
            ReDim Preserve VariabLoT(Nvariab), VariabUpT(Nvariab)
            ReDim Preserve VariabDeriv(Nvariab), VariabDerivT(Nvariab)
            ReDim Preserve VariabTemp(Nvariab)
            Call VariabOut()
            Exit Sub
        End If

        ' Moves each later entry down by one slot. Example: with four entries, deleting entry 2
        ' sets Nvariab to 3 and moves entries 3 and 4 into slots 2 and 3. The resize below then
        ' drops slot 4. Only jVariab, VariabType, VariabLo and VariabUp are shifted; the other
        ' per-variable arrays are only truncated.
        For i = NumOfVariab To Nvariab
            jVariab(i) = jVariab(i + 1)
            VariabType(i) = VariabType(i + 1)
            VariabLo(i) = VariabLo(i + 1)
            VariabUp(i) = VariabUp(i + 1)
        Next i
        ' Truncates every per-variable array to the new count, dropping the now duplicated last
        ' slot.
        ReDim Preserve VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
        ReDim Preserve GlobalBestC(Nvariab)
        ReDim Preserve VariabType(Nvariab), jVariab(Nvariab)
        ReDim Preserve VariabLo(Nvariab), VariabUp(Nvariab)
        ReDim Preserve VariabLoT(Nvariab), VariabUpT(Nvariab)
        ReDim Preserve VariabDeriv(Nvariab), VariabDerivT(Nvariab)
        ReDim Preserve VariabTemp(Nvariab)

        OptimHyouji.Hide()
        Call VariabOut()
        OptimHyouji.Show()
        VariabNbrBox.Focus()

    End Sub

    Private Sub DelButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DelButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabUpBox.Focus()
            Exit Sub
        End If

        If KeyCode = System.Windows.Forms.Keys.Down Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Right Then ChangeButton.Focus()
        If KeyCode = System.Windows.Forms.Keys.Left Then AddButton.Focus()
    End Sub

    ''' <summary>
    ''' Sets up the form each time it opens. It prepares the help topic, blank number fields,
    ''' language-dependent captions and type list, and zero bounds. It also places the form relative
    ''' to the main window and disables the main and drawing windows until the form closes.
    ''' </summary>
    Private Sub Variables_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim MinVVi, MaxVVi As Double

        Dim pathName As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is looked up in an hlp folder beside the executable, and the HelpProvider
        ' opens topic 13101 by topic id.
        HelpProvider1.HelpNamespace = pathName.Directory.FullName + "\hlp\" + "MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "13101")

        ' Both number fields start blank, padded to six characters by the @ mask.
        VariabNbrBox.Text = "    "
        VariabNbrBox.Text = VB6.Format(VariabNbrBox.Text, "@@@@@@")

        SurfNbrBox.Text = "    "
        SurfNbrBox.Text = VB6.Format(SurfNbrBox.Text, "@@@@@@")

        If Language = "ENG" Then
            ' Captions are replaced only when Language is ENG; otherwise they are left as they
            ' are.
            Me.Text = "Variable Editor"
            Label1.Text = "Variable Nbr"
            Label8.Text = "Used for [Delete] or [Change]"
            Label15.Text = "The following Items are used for [Add] or [Change]"
            Label2.Text = "Srf Nbr"
            Label3.Text = "Variable Type"
            Label4.Text = "Lower Limit"
            Label5.Text = "Upper Limit"
            MenuClose.Text = "Close"
            MnuClear.Text = "Clear"
            MnuTemplate.Text = "Template"
            Help.Text = "Help"
            AddButton.Text = "Add"
            DelButton.Text = "Delete"
            ChangeButton.Text = "Change"
            CloseButton.Text = "Close"
            ' Item positions 0 to 8 are fixed. EditingVariable, AddButton_Click and
            ' ChangeButton_Click all identify types by these positions, so inserting or reordering
            ' items must be mirrored there.
            VarTypComboBox.Items.Insert(0, "CV Vertex Curvature")
            VarTypComboBox.Items.Insert(1, "TH Thicness")
            VarTypComboBox.Items.Insert(2, "CC Conic Constant")
            VarTypComboBox.Items.Insert(3, "AD 4th order coefficient")
            VarTypComboBox.Items.Insert(4, "AE 6th order coefficient")
            VarTypComboBox.Items.Insert(5, "AF 8th order coefficient")
            VarTypComboBox.Items.Insert(6, "AG 10th order coefficient")
            VarTypComboBox.Items.Insert(7, "N1 Refractive Index")


            ' The NV item is added only with at least three wavelengths (Nwave >= 3); otherwise
            ' the list ends at N1.
            If Nwave >= 3 Then
                VarTypComboBox.Items.Insert(8, "NV Abbe Number")
            End If


        Else

            ' The Japanese list keeps the same item order as the English one, so both languages
            ' map to the same codes.
            VarTypComboBox.Items.Insert(0, "CV 頂点曲率")
            VarTypComboBox.Items.Insert(1, "TH 面間隔")
            VarTypComboBox.Items.Insert(2, "CC 円錐定数")
            VarTypComboBox.Items.Insert(3, "AD 4次の係数")
            VarTypComboBox.Items.Insert(4, "AE 6次の係数")
            VarTypComboBox.Items.Insert(5, "AF 8次の係数")
            VarTypComboBox.Items.Insert(6, "AG 10次の係数")
            VarTypComboBox.Items.Insert(7, "N1 屈折率")


            If Nwave >= 3 Then
                VarTypComboBox.Items.Insert(8, "NV アッベ数")
            End If

        End If

        ' The default selection is CV, with both bounds 0.
        VarTypComboBox.Text = VB6.GetItemString(VarTypComboBox, 0)

        MinVVi = 0
        VariabLoBox.Text = VB6.Format(VB6.Format(MinVVi, "0.000000"), "@@@@@@@@@@@@@@@@")

        MaxVVi = 0
        VariabUpBox.Text = VB6.Format(VB6.Format(MaxVVi, "0.000000"), "@@@@@@@@@@@@@@@@")


        ' IoptimState is 1 while the form is open, and Variables_FormClosed resets it to 0.
        IoptimState = 1

        ' 以下は大型ディスプレイのとき、レンズデータシート移動でバグる事への対応
        ' CurrentCell を変えることでリフレッシュさせる

        Me.StartPosition = FormStartPosition.Manual
        ' The form opens at the offset OutVBX, OutVBY from the main window, saved by
        ' Variables_FormClosed last time. A non-positive top or left is moved to 30.
        Top = MIVIRO.Top + OutVBY
        Left = MIVIRO.Left + OutVBX

        If Top <= 0 Then Top = 30
        If Left <= 0 Then Left = 30


        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow) 'カレントセルを変える事でリフレッシュ（なぜか届く)
        ' The main window is disabled while the editor is open, and the drawing window too when
        ' LensDrawnFlag is 1. CloseButton_Click, MenuClose_Click and Variables_FormClosed enable
        ' them again.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

    End Sub


    ''' <summary>
    ''' Runs however the form closes. It saves the form's offset for the next Load, enables the main
    ''' and drawing windows and resets IoptimState. It also closes OptimHyouji and gives focus back
    ''' to the lens grid after resetting its current cell.
    ''' </summary>
    Private Sub Variables_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.StartPosition = FormStartPosition.Manual
        ' The offset is stored relative to MIVIRO, so the editor reopens in the same place
        ' relative to the main window even if that window has moved.
        OutVBY = Me.Top - MIVIRO.Top
        OutVBX = Me.Left - MIVIRO.Left

        MIVIRO.Enabled = True
        IoptimState = 0
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        OptimHyouji.Close()

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow) 'カレントセルを変える事でリフレッシュさせる　なぜか届く
        MIVIRO.Lens.Focus()
    End Sub

    ''' <summary>
    ''' Calls KeybdEvent twice for F1, with 0 and then 2 as the third argument. The HelpProvider set
    ''' up in Variables_Load supplies the topic for F1 on this form.
    ''' </summary>
    Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click

        Call KeybdEvent(vbKeyF1, 0, 0, 0)
        Call KeybdEvent(vbKeyF1, 0, 2, 0)

    End Sub

    ''' <summary>
    ''' Closes the editor like CloseButton_Click but does not rewrite the V markers in the lens
    ''' grid.
    ''' </summary>
    Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        Me.Close()
        OptimHyouji.Close()
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

    End Sub

    ''' <summary>
    ''' Empties the list. ReDim without Preserve recreates each listed array with only slot 0 and
    ''' discards all entries. The listing is then redrawn, and focus moves to SurfNbrBox.
    ''' </summary>
    Sub MnuClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClear.Click
        Nvariab = 0
        ReDim VariabX(Nvariab), VariabXL(Nvariab), GeC(Nvariab), BestC(Nvariab)
        ReDim GlobalBestC(Nvariab)
        ReDim VariabType(Nvariab), jVariab(Nvariab)
        ReDim VariabLo(Nvariab), VariabUp(Nvariab)
        ReDim VariabLoT(Nvariab), VariabUpT(Nvariab)
        ReDim VariabTemp(Nvariab)

        OptimHyouji.Visible = False
        Call VariabOut()
        OptimHyouji.Show()
        SurfNbrBox.Focus()
    End Sub


    ''' <summary>
    ''' Clicking selects the whole content, so typing replaces it; every edit box in this form does
    ''' the same.
    ''' </summary>
    Private Sub SurfNbrBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurfNbrBox.Click
        SurfNbrBox.SelectAll()
    End Sub

    ''' <summary>
    ''' The text on entry is kept in Tag so SurfNbrBox_KeyUp can restore it on Escape.
    ''' </summary>
    Private Sub SurfNbrBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurfNbrBox.Enter
        SurfNbrBox.Tag = SurfNbrBox.Text
        SurfNbrBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up moves to VariabNbrBox and Down to VarTypComboBox; every other key is marked handled here.
    ''' </summary>
    Private Sub SurfNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SurfNbrBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabNbrBox.Focus()
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.Down Then
            VarTypComboBox.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' The control never inserts characters itself. Each key press is either a finish key or passed
    ''' to InpInt. Both paths leave KeyAscii at 0, so default insertion is suppressed and the text
    ''' is reselected.
    ''' </summary>
    Private Sub SurfNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SurfNbrBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ProcChar As String
        Dim BsChar, ReturnChar, EndChar As String

        ProcChar = Chr(KeyAscii)
        BsChar = Chr(8)
        ReturnChar = Chr(13)
        EndChar = Chr(9)


        ' Return or Tab finishes the entry: TempText is cleared and the text is right-aligned in
        ' five characters.
        If ProcChar = ReturnChar Or ProcChar = EndChar Then
            TempText = ""
            SurfNbrBox.Text = VB6.Format(SurfNbrBox.Text, "@@@@@")
            KeyAscii = 0
        Else
            ' InpInt receives the box, a limit of 4 and the typed character, and it maintains the
            ' text.
            Call InpInt(SurfNbrBox, 4, ProcChar)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            SurfNbrBox.SelectAll()
        End If
    End Sub

    Private Sub SurfNbrBox_KeyUp(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.KeyEventArgs) Handles SurfNbrBox.KeyUp
        ' Escape puts back the text saved in Tag when the box was entered.
        If e.KeyCode = Keys.Escape Then
            SurfNbrBox.Text = SurfNbrBox.Tag
            SurfNbrBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Leaving applies the same five-character alignment as Return, however focus moves away.
    ''' </summary>
    Private Sub SurfNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SurfNbrBox.Leave

        TempText = ""
        SurfNbrBox.Text = VB6.Format(SurfNbrBox.Text, "@@@@@")

    End Sub

    Private Sub VariabLoBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabLoBox.Click
        VariabLoBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag holds the text on entry so Escape in VariabLoBox_KeyUp can restore it.
    ''' </summary>
    Private Sub VariabLoBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabLoBox.Enter
        VariabLoBox.Tag = VariabLoBox.Text
        VariabLoBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to VarTypComboBox and Down to VariabUpBox; other keys are marked handled.
    ''' </summary>
    Private Sub VariabLoBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VariabLoBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VarTypComboBox.Focus()
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.Down Then
            VariabUpBox.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Follows the SurfNbrBox_KeyPress pattern but uses a floating-point input routine. Only Return
    ''' finishes here, whereas SurfNbrBox also accepts Tab.
    ''' </summary>
    Private Sub VariabLoBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VariabLoBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ProcChar As String
        Dim Temp As Double

        ProcChar = Chr(KeyAscii)
        If ProcChar = vbCr Then
            TempText = ""
            ' Val parses the text, and the value is shown by the zero, exponent and fixed rule
            ' used in EditingVariable, right-aligned in 16 characters.
            Temp = Val(VariabLoBox.Text)
            If Temp = 0 Then
                VariabLoBox.Text = VB6.Format(Temp, "0.000000")
            ElseIf Math.Abs(Temp) >= 100000 Or Math.Abs(Temp) < 0.00001 Then
                VariabLoBox.Text = VB6.Format(Temp, "0.000000E+00")
            Else
                VariabLoBox.Text = VB6.Format(Temp, "0.000000")
            End If
            VariabLoBox.Text = VB6.Format(VariabLoBox.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0
        Else
            ' InpFloat gets a limit of 16 and 1 as its last argument; DerivBox passes 0 there.
            Call InpFloat(VariabLoBox, 16, ProcChar, 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VariabLoBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the text saved when the box was entered.
    ''' </summary>
    Private Sub VariabLoBox_KeyUp(ByVal sender As Object,
                                  ByVal e As System.Windows.Forms.KeyEventArgs) Handles VariabLoBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            VariabLoBox.Text = VariabLoBox.Tag
            VariabLoBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Reformats on leave, so the bound is shown in the standard format whichever way focus left
    ''' the box.
    ''' </summary>
    Private Sub VariabLoBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VariabLoBox.Leave
        Dim Tempp As Double

        TempText = ""
        Tempp = Val(VariabLoBox.Text)
        If Tempp = 0 Then
            VariabLoBox.Text = VB6.Format(Tempp, "0.000000")
        ElseIf Math.Abs(Tempp) >= 100000 Or Math.Abs(Tempp) < 0.00001 Then
            VariabLoBox.Text = VB6.Format(Tempp, "0.000000E+00")
        Else
            VariabLoBox.Text = VB6.Format(Tempp, "0.000000")
        End If

        VariabLoBox.Text = VB6.Format(VariabLoBox.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    Private Sub VariabNbrBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabNbrBox.Click
        VariabNbrBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag keeps the entry-time text for Escape in VariabNbrBox_KeyUp.
    ''' </summary>
    Private Sub VariabNbrBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabNbrBox.Enter
        VariabNbrBox.Tag = VariabNbrBox.Text
        VariabNbrBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up keeps default handling, Down moves to SurfNbrBox, and other keys are marked handled.
    ''' </summary>
    Private Sub VariabNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VariabNbrBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SurfNbrBox.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Typing goes through InpInt, as in SurfNbrBox. Return or Tab also loads the typed entry into
    ''' the edit fields through EditingVariable, with messages on.
    ''' </summary>
    Private Sub VariabNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VariabNbrBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ProcChar, ReturnChar, BsChar, EndChar As String
        Dim ProcNBR As Short
        Dim iV As Short = Val(VariabNbrBox.Text)

        ProcChar = Chr(KeyAscii)
        BsChar = Chr(8)
        ReturnChar = Chr(13)
        EndChar = Chr(9)

        ' TempText is cleared before loading, so the following Leave does not call EditingVariable
        ' again for the same number.
        If ProcChar = ReturnChar Or ProcChar = EndChar Then
            TempText = ""
            VariabNbrBox.Text = VB6.Format(VariabNbrBox.Text, "@@@@@")
            KeyAscii = 0
            ProcNBR = Val(VariabNbrBox.Text)
            Call EditingVariable(ProcNBR, 1)
        Else
            Call InpInt(VariabNbrBox, 4, ProcChar)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VariabNbrBox.SelectAll()
        End If
    End Sub
    Private Sub VariabNbrBox_KeyUp(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.KeyEventArgs) Handles VariabNbrBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            VariabNbrBox.Text = VariabNbrBox.Tag
            VariabNbrBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' If focus leaves while TempText is still non-empty, the typed number is loaded silently
    ''' (MsgDisp 0). The Return and Tab path has already cleared TempText, so this load happens only
    ''' when the user leaves without those keys.
    ''' </summary>
    Private Sub VariabNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VariabNbrBox.Leave
        Dim iV As Short
        If TempText <> "" Then
            iV = Val(VariabNbrBox.Text)
            Call EditingVariable(iV, 0)
        End If
        TempText = ""
        VariabNbrBox.Text = VB6.Format(VariabNbrBox.Text, "@@@@@")

    End Sub

    Private Sub VariabUpBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabUpBox.Click
        VariabUpBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag keeps the entry-time text for Escape in VariabUpBox_KeyUp.
    ''' </summary>
    Private Sub VariabUpBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariabUpBox.Enter
        VariabUpBox.Tag = VariabUpBox.Text
        VariabUpBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to VariabLoBox and Down to DerivBox, continuing the vertical chain that ends at
    ''' AddButton.
    ''' </summary>
    Private Sub VariabUpBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VariabUpBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabLoBox.Focus()
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.Down Then
            DerivBox.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Uses the same finish-on-Return and InpFloat handling as VariabLoBox_KeyPress.
    ''' </summary>
    Private Sub VariabUpBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VariabUpBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ProcChar, ReturnChar As String
        Dim Temp As Double

        ProcChar = Chr(KeyAscii)
        ReturnChar = Chr(13)

        If ProcChar = ReturnChar Then

            TempText = ""
            Temp = Val(VariabUpBox.Text)
            If Temp = 0 Then
                VariabUpBox.Text = VB6.Format(Temp, "0.000000")
            ElseIf Math.Abs(Temp) >= 100000 Or Math.Abs(Temp) < 0.00001 Then
                VariabUpBox.Text = VB6.Format(Temp, "0.000000E+00")
            Else
                VariabUpBox.Text = VB6.Format(Temp, "0.000000")
            End If

            VariabUpBox.Text = VB6.Format(VariabUpBox.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0
        Else
            Call InpFloat(VariabUpBox, 16, ProcChar, 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VariabUpBox.SelectAll()
        End If
    End Sub

    Private Sub VariabUpBox_KeyUp(ByVal sender As Object,
                                  ByVal e As System.Windows.Forms.KeyEventArgs) Handles VariabUpBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            VariabUpBox.Text = VariabUpBox.Tag
            VariabUpBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Applies the same normalization as VariabLoBox_Leave to the upper bound.
    ''' </summary>
    Private Sub VariabUpBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VariabUpBox.Leave
        Dim Tempp As Double

        TempText = ""
        Tempp = Val(VariabUpBox.Text)
        If Tempp = 0 Then
            VariabUpBox.Text = VB6.Format(Tempp, "0.000000")
        ElseIf Math.Abs(Tempp) >= 100000 Or Math.Abs(Tempp) < 0.00001 Then
            VariabUpBox.Text = VB6.Format(Tempp, "0.000000E+00")
        Else
            VariabUpBox.Text = VB6.Format(Tempp, "0.000000")
        End If

        VariabUpBox.Text = VB6.Format(VariabUpBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub
    ''' <summary>
    ''' Wired to the combo box but takes no action, so the combo's own key handling applies.
    ''' </summary>
    Private Sub VarTypComboBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VarTypComboBox.KeyDown

    End Sub

    ''' <summary>
    ''' The Template menu builds the list through TemplateVariable, which refuses when entries
    ''' already exist.
    ''' </summary>
    Private Sub MnuTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTemplate.Click
        Call TemplateVariable()
    End Sub

    ''' <summary>
    ''' Selects all text on click, like the other edit boxes.
    ''' </summary>
    Private Sub DerivBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DerivBox.Click
        DerivBox.SelectAll()
    End Sub

    Private Sub DerivBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DerivBox.Enter
        DerivBox.Tag = DerivBox.Text
        DerivBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes back to VariabUpBox and Down to AddButton.
    ''' </summary>
    Private Sub DerivBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DerivBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariabUpBox.Focus()
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.Down Then
            AddButton.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Follows the bound boxes' pattern, but InpFloat gets 0 as its last argument.
    ''' </summary>
    Private Sub DerivBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DerivBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ProcChar, ReturnChar As String
        Dim Temp As Double

        ProcChar = Chr(KeyAscii)
        ReturnChar = Chr(13)

        If ProcChar = ReturnChar Then

            TempText = ""
            Temp = Val(DerivBox.Text)
            If Temp = 0 Then
                DerivBox.Text = VB6.Format(Temp, "0.000000")
            ElseIf Math.Abs(Temp) >= 100000 Or Math.Abs(Temp) < 0.00001 Then
                DerivBox.Text = VB6.Format(Temp, "0.000000E+00")
            Else
                DerivBox.Text = VB6.Format(Temp, "0.000000")
            End If

            DerivBox.Text = VB6.Format(DerivBox.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0
        Else
            Call InpFloat(DerivBox, 16, ProcChar, 0)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            DerivBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the text saved in Tag by DerivBox_Enter.
    ''' </summary>
    Private Sub DerivBox_KeyUp(ByVal sender As Object,
                               ByVal e As System.Windows.Forms.KeyEventArgs) _
                               Handles DerivBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            DerivBox.Text = DerivBox.Tag
            DerivBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes DerivBox with the shared zero, exponent and fixed rule, right-aligned in 16
    ''' characters.
    ''' </summary>
    Private Sub DerivBox_Leave(ByVal eventSender As System.Object,
                               ByVal eventArgs As System.EventArgs) Handles DerivBox.Leave
        Dim Tempp As Double

        TempText = ""
        Tempp = Val(DerivBox.Text)

        If Tempp = 0 Then
            DerivBox.Text = VB6.Format(Tempp, "0.000000")
        ElseIf Math.Abs(Tempp) >= 100000 Or Math.Abs(Tempp) < 0.00001 Then
            DerivBox.Text = VB6.Format(Tempp, "0.000000E+00")
        Else
            DerivBox.Text = VB6.Format(Tempp, "0.000000")
        End If

        DerivBox.Text = VB6.Format(DerivBox.Text, "@@@@@@@@@@@@@@@@")

    End Sub

End Class
