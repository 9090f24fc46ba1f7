' Event handlers for the CamOut form: showing the LoadCPO4A input form again, filtering keys in
' two numeric boxes, printing, exporting the Cstep table, two paired coordinate-sign check boxes,
' and SuFile, which steps through the cam table and writes per-step group shifts to SUFILE.TXT.
' SuFile and CompeHozon share the module-level spacing array Th and the step tables Astep, Bstep,
' Cstep, Dstep and Fstep. SuHyou must run before SuFile, because it is the handler here that
' enables the SuFile button. SuFile fills Cstep only when InnerFlag is 0, and CompeHozon writes
' that table out negated.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class CamOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the drawing and moves focus to LoadCPO4A: Cam_OK when InnerFlag is 1 or ShiftMode is
    ''' nonzero, otherwise Sstep.
    ''' </summary>
    Private Sub CamData_Shusei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CamData_Shusei.Click
        Dim f As Graphics
        ' The Graphics object is created even when DrawP is hidden, so the Dispose after the label
        ' runs on both paths.
        f = Graphics.FromImage(DrawP.Image)
        If DrawP.Visible = True Then
            f.Clear(Color.White)
            DrawP.Visible = False
            GoTo L0010
        End If
L0010:
        f.Dispose()
        LoadCPO4A.Visible = True
        '⇒２００８．１０．２１
        If (InnerFlag = 1) Then
            LoadCPO4A.Cam_OK.Focus()
        Else
            If ShiftMode = 0 Then
                LoadCPO4A.Sstep.Focus()
            End If
            If ShiftMode <> 0 Then
                LoadCPO4A.Cam_OK.Focus()
            End If

            ' When CamTypeV is 0, BariType is set to its second list entry (index 1) and shown in
            ' magenta.
            If CamTypeV = 0 Then
                LoadCPO4A.BariType.ForeColor = Color.Magenta
                LoadCPO4A.BariType.Text = LoadCPO4A.BariType.Items(1)
            End If
        End If
        '⇐２００８．１０．２１
    End Sub

    ''' <summary>
    ''' Any key other than Enter is passed to InpFloat with the arguments 5 and 0. e.Handled is then
    ''' set so the text box does not insert the key itself.
    ''' </summary>
    Private Sub CamHaba_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CamHaba.KeyPress
        Dim cawd, CurAscW, KeyStr, KeyR As String
        Dim AscW As Short
        AscW = CShort(Asc(e.KeyChar))
        KeyR = CStr(Chr(AscW))
        cawd = Chr(8)
        CurAscW = Chr(13)
        ' Enter (code 13) is left unhandled and keeps its default behaviour.
        If KeyR = CurAscW Then
            GoTo L0010
        End If
        InpFloat(CamHaba, 5, KeyR, 0)
        AscW = 0
        e.Handled = True
        Exit Sub
L0010:
    End Sub

    Private Sub CamHaba_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CamHaba.LostFocus
        TempText = ""
        ' "@@@@@@" pads the text with leading spaces to six characters. Val skips those spaces, so
        ' "2.5" becomes "   2.5" and then 2.5, and text that is not a number gives 0.
        CamHaba.Text = VB6.Format(CamHaba.Text, "@@@@@@")
        CamHabaV = Val(CamHaba.Text)
    End Sub

    Private Sub CamOut_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CamOut_Print.Click
        ' Any error in either print routine shows the message box, and Resume Next then continues
        ' after the failing statement.
        On Error GoTo L0010
        ' A visible drawing is printed as graphics; otherwise the listing is printed.
        If DrawP.Visible = True Then
            PrinCamG2()
        Else
            PrinCamL()
        End If
        Exit Sub
L0010:
        Dim Msg As String
        Msg = "フォームの印刷ができません"
        MsgBox(Msg)
        Resume Next
    End Sub

    Private Sub CompeHozon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompeHozon.Click
        FileOpen(6, "Compe.txt", OpenMode.Output)
        Dim i As Short
        Dim Space, Ddd, Ccc, Pos As Single
        pai = 3.141592654
        ' Space is the arc length for the angle kaitenkaku on a circle of diameter gaikei. For
        ' example, gaikei 100 and kaitenkaku 36 give 31.416, and NstepV 10 gives a pitch Ddd of
        ' 3.1416 per step.
        Space = gaikei * pai * kaitenkaku / 360
        Ddd = Space / NstepV
        PrintLine(6, SPC(1), NstepV)
        ' The loop runs five steps past each end of the range, so Pos goes from -5·Ddd to
        ' (NstepV+5)·Ddd, and each row holds the step number, the position and Cstep negated.
        For i = -5 To NstepV + 5
            Pos = Ddd * i
            Ccc = -Cstep(i)

            PrintLine(6, SPC(1), i, SPC(1), Pos, SPC(1), Ccc)
        Next i
        FileClose(6)

    End Sub

    ''' <summary>
    ''' KikaiZahyo and SugakuZahyo are kept opposite each other. SugakuMinus is +1 for the
    ''' KikaiZahyo setting and -1 for the SugakuZahyo setting.
    ''' </summary>
    Private Sub KikaiZahyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KikaiZahyo.Click
        If KikaiZahyo.Checked = True Then
            SugakuZahyo.Checked = False
            SugakuMinus = 1
        End If
        If KikaiZahyo.Checked = False Then
            SugakuZahyo.Checked = True
            SugakuMinus = -1
        End If

    End Sub

    ''' <summary>
    ''' NanameCheck mirrors the check box as 1 (checked) or 0.
    ''' </summary>
    Private Sub NanameBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NanameBox.Click
        If NanameBox.Checked = False Then
            NanameCheck = 0
            GoTo L0010
        End If
        If NanameBox.Checked = True Then
            NanameCheck = 1
        End If
L0010:
    End Sub

    ''' <summary>
    ''' For each step from SstepV to EstepV, this computes the group spacings that keep the system
    ''' in its target state, using Gauss, and writes each step's shifts as a row of SUFILE.TXT. Each
    ''' changed Th entry is saved first and written back after the row is computed.
    ''' </summary>
    Private Sub SuFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuFile.Click
        Dim K, Sta, Yu, M, N, G, Com2, Com3 As Integer
        Dim Dif2, Tfin, Delta, Sfin, Crit1, Crit2, MagThA, MagThC, TT4, Crit5, Dif4, Sfin2 As Double
        Dim MagShift, Pmag, Ppt, Pis, Pimag, Thsave1, Thsave2, Thsave3, ThsaveC, StoreC As Double
        Dim Ustr1, Ustr2, Ustr3, Ustr4, Ustr5, Ustr6, Ustr7, Ustr6n As String
        Dim LL, Kmove, Z5, Z6, Z7 As Double
        Dim Uzh As Short
        Dim Us As Integer
        Dim Be, St, Ge, He, Mu, Omegya, A, Delta1, Bv, Cvn, Dvn, Btx, Fsh, Bt1 As Double
        Dim Ush, Ts1, Ts2, Ts3, VvC, Fss, Ust6n, InSave, OutSave As Double
        ' With four groups, the surface ranges are 1..G, M..K and Yu..Com3, with Sta as the moving
        ' spacing.
        If Gunsu = 4 Then
            Com2 = 1
            Sta = Th1V
            N = Sta + 1
            G = Th2V
            M = G + 1
            K = Th3V
            Yu = K + 1
            Com3 = Msurf - 1
        End If
        ' With two groups, Yu equals Com3, so the later rear-group branch is skipped and Delta1 is
        ' simply -Bt1.
        If Gunsu = 2 Then
            Com2 = 1
            Sta = 1
            N = 1
            G = Th2V
            M = G + 1
            K = Msurf - 1
            Yu = K
            Com3 = K
        End If
        If InnerFlag = 0 Then
            If Gunsu = 2 Then
                Gunsu = 2.4
            End If
            If Gunsu = 2.4 Then
                Gunsu = 2
            End If
        End If
        MsgPrintFlag = 2
        FileOpen(6, "SUFILE.TXT", OpenMode.Output)
        If InnerFlag = 1 Then
            ' The header columns match the Write calls at the end of the loop: Head(5..7) label
            ' Pmag, Btx and Dstep, and Head(8) labels Tmag.
            Write(6, Head(1), Head(2), Head(3), Head(4), "IF_Th(i-1)", "IF_Th(j)", "IF移動量", Head(5), Head(6), Head(7))
        ElseIf Finite = 1 Then
            Write(6, Head(1), Head(2), Head(3), Head(4), Head(5), Head(6), Head(7), Head(8), "( 逆倍率 )")
        Else
            Write(6, Head(1), Head(2), Head(3), Head(4), Head(5), Head(6), Head(7))
        End If
        For Us = SstepV To EstepV
            If InnerFlag = 0 Then
                ' Be is the step's shift of the moving spacing: linear in Us when CamTypeV is 0,
                ' otherwise taken from the Astep table.
                Be = DeltaThV * Us
                If CamTypeV <> 0 Then
                    Be = Astep(Us)
                End If
                If Yu <> Com3 Then
                    Call Gauss(Yu, Com3, Ge, He, Mu, Omegya)
                    If Mu <> 0 Then
                        ' Delta1 = 1/(-Mu - 1/(Bt1 - Cvn)) - Bv. For example, Mu 0.5, Ge 1, Omegya
                        ' 1 and Bt1 10 give Bv 0 and Cvn 0, so Delta1 = 1/(-0.5 - 0.1) = -1.6667.
                        A = -1.0# / Mu
                        Bv = (Omegya - 1.0#) / Mu
                        Cvn = (1.0# - Ge) / Mu
                        Bt1 = Bt(0) + Dstep(Us)
                        Delta1 = 1.0# / A - 1.0# / (Bt1 - Cvn)
                        Delta1 = 1.0# / Delta1 - Bv
                    Else
                        Bt1 = Bt(0) + Dstep(Us)
                        ' When Mu is 0 for the rear range, CalcTTLA supplies TT4 and Delta1
                        ' becomes -(Bt1 + TT4).
                        Call CalcTTLA(TT4, Yu, Com3)
                        Delta1 = -(Bt1 + TT4)

                    End If
                Else
                    Bt1 = Bt(0) + Dstep(Us)
                    Delta1 = -Bt1
                End If

                ' Be is added only for the Gauss call over 1..G, and the spacing is restored right
                ' after it.
                If Gunsu = 2 Then
                    ThsaveC = Th(0)
                    Th(0) = ThsaveC + Be
                End If
                If Gunsu = 4 Then
                    Thsave1 = Th(Sta)
                    Th(Sta) = Thsave1 + Be
                End If

                Call Gauss(Com2, G, Ge, He, Mu, Omegya)
                MagThA = -Ge / Mu
                ' With Finite set and a nonzero Th(0), MagThA is recomputed for an object at
                ' distance Th(0) instead of infinity.
                If Finite = 1 And Th(0) <> 0 Then
                    Fsh = -Mu
                    Btx = (Omegya - 1.0#) / Mu
                    Ush = (1.0# - Ge) / Mu
                    MagThA = Ush + 1.0# / (Fsh - 1.0# / (Th(0) + Btx))
                End If
                If Gunsu = 2 Then
                    Th(0) = ThsaveC
                End If
                If Gunsu = 4 Then
                    Th(Sta) = Thsave1
                End If

                ' In the two-group sum, the Th(0) terms cancel, leaving TTL(0) + Bt(0) - TTL(2) -
                ' MagThA - Be.
                If Gunsu = 2 And Finite = 1 Then
                    '⇐2004c
                    MagThC = TTL(0) + Th(0) + Bt(0) - TTL(2) - MagThA - Th(0) - Be
                ElseIf Gunsu = 4 Then
                    MagThC = TTL(0) - TTL(1) - TTL(2) - Th(Sta) - Be - MagThA - Delta1 - TTL(4)
                    '⇐10.29--1
                End If
                Call Gauss(M, K, Ge, He, Mu, Omegya)
                Bv = (Omegya - 1.0#) / Mu
                Cvn = (1.0# - Ge) / Mu
                A = -Mu
                St = MagThC
                Ge = St - TTL(3)
                ' Ge, He, Mu and Omegya are reused here as the terms of the quadratic x² + He·x +
                ' Mu = 0. The absolute value keeps Sqrt real even when the discriminant is
                ' negative.
                He = Bv - Ge + Cvn
                Mu = -(Ge + Bv - Cvn) / A
                Mu = Bv * (Cvn - Ge) - Mu
                Omegya = Math.Abs(He * He - 4.0# * Mu)
                ' Uzh selects the root: 1 takes the + root, and any other value takes the − root.
                If Uzh = 1 Then
                    Ts1 = (-He + System.Math.Sqrt(Omegya)) / 2.0#
                    Tfin = Ge - Ts1
                    Ts2 = MagThA + Ts1
                    Ts3 = Tfin + Delta1
                    If Gunsu = 2 Then
                        Ts3 = Tfin
                    End If
                Else
                    Ts1 = (-He - System.Math.Sqrt(Omegya)) / 2.0#
                    Tfin = Ge - Ts1
                    Ts2 = MagThA + Ts1
                    Ts3 = Tfin + Delta1
                    If Gunsu = 2 Then
                        Ts3 = Tfin
                    End If
                End If
                If Gunsu = 2 Then
                    ThsaveC = Th(0)
                End If
                If Gunsu = 4 Then
                    ThsaveC = Th(Sta)
                End If
                ' From here on, Ts1 holds the original Th(K), so Cstep is measured against the
                ' unshifted spacing.
                StoreC = Th(G)
                Ts1 = Th(K)
                If Gunsu = 2 Then
                    Th(0) = ThsaveC + Be
                End If
                If Gunsu = 4 Then
                    Th(Sta) = ThsaveC + Be
                End If
                Th(G) = Ts2
                Th(K) = Ts3
                ' The trial spacings are applied and the whole system is evaluated, so the Pmag
                ' and Btx below reflect this step.
                Call Gauss(1, Msurf - 1, Ge, He, Mu, Omegya)
                '⇒2007b
                If CamTypeV = 0 Then
                    Astep(Us) = Be
                End If
                Bstep(Us) = Ts2 - StoreC
                Cstep(Us) = Ts3 - Ts1
            Else
                ' In inner mode, the tables already filled are applied, and InnerZoom gives the
                ' two inner spacings. Fstep records how far the second one moved from its saved
                ' value.
                ThsaveC = Th(Sta)
                StoreC = Th(G)
                Ts1 = Th(K)
                InSave = Th(InStartV - 1)
                OutSave = Th(InEndV)
                '⇓-1
                Th(Sta) = Th(Sta) + Astep(Us)
                '⇑-1
                Th(G) = Th(G) + Bstep(Us)
                Th(K) = Th(K) + Cstep(Us)
                '⇓-1
                Bt1 = Bt(0) + Dstep(Us)
                Call InnerZoom(Bt1, VvC, Fss)
                Fstep(Us) = -(Fss - OutSave)
                Th(InStartV - 1) = VvC
                Th(InEndV) = Fss
                Call Gauss(1, Msurf - 1, Ge, He, Mu, Omegya)
            End If
            ' Pmag is -1/Mu and Btx is -Ge/Mu for the whole system.
            Pmag = -1.0# / Mu
            Btx = -Ge / Mu
            Ush = (Omegya - 1.0#) / Mu
            Fsh = (1.0# - Ge) / Mu
            Tmag = 0.0#
            '⇒2004d

            If Finite = 1 And Th(0) <> 0 Then
                ' For a finite object, Btx becomes the image distance, Tmag the ratio, and Ust6n
                ' its reciprocal, which the header labels as the inverse magnification.
                Btx = Fsh + 1.0# / (-Mu - 1.0# / (Th(0) + Ush))
                Tmag = -(Btx - Fsh) / (Th(0) + Ush)
                Ust6n = 1.0# / Tmag
            End If
            '⇐2004d
            If Gunsu = 2 Then
                Th(0) = ThsaveC
            End If
            If Gunsu = 4 Then
                Th(Sta) = ThsaveC
            End If
            ' The saved spacings are written back before the next step.
            Th(G) = StoreC
            Th(K) = Ts1
            If InnerFlag = 1 Then
                Th(InStartV - 1) = InSave
                Th(InEndV) = OutSave
            End If
            Ustr(1) = VB6.Format(Us, "####0")
            Ustr(2) = VB6.Format(Astep(Us), "###0.000")
            Ustr(3) = VB6.Format(Bstep(Us), "###0.000")
            Ustr(4) = VB6.Format(Cstep(Us), "###0.000")
            If InnerFlag = 1 Then
                Vstr(1) = VB6.Format(VvC, "###0.000")
                Vstr(2) = VB6.Format(Fss, "###0.000")
                Vstr(3) = VB6.Format(Fstep(Us), "###0.000")
            End If
            Tfin = 0.0#
            Ustr(5) = VB6.Format(Tfin, "###0.000")

            Ustr(6) = VB6.Format(Pmag, "###0.000")
            Ustr(7) = VB6.Format(Btx, "###0.000")

            Ustr(8) = VB6.Format(Dstep(Us), "###0.000")

            If Finite = 1 Then
                Ustr(9) = VB6.Format(Tmag, "####0.0000") '⇐2004d
                Ustr6n = VB6.Format(Ust6n, "####0.0000") '⇐2004d
            End If
            '⇐99．２２．19
            If InnerFlag = 1 Then
                ' Each row follows the column order of its header.
                Write(6, Ustr(1), Ustr(2), Ustr(3), Ustr(4), Vstr(1), Vstr(2), Vstr(3), Ustr(6), Ustr(7), Ustr(8))
            Else
                If Finite = 1 Then
                    Write(6, Ustr(1), Ustr(2), Ustr(3), Ustr(4), Ustr(6), Ustr(7), Ustr(8), Ustr(9), Ustr6n) '⇐2004 D
                Else
                    Write(6, Ustr(1), Ustr(2), Ustr(3), Ustr(4), Ustr(6), Ustr(7), Ustr(8))
                End If
            End If
        Next Us
        FileClose(6)
    End Sub

    ''' <summary>
    ''' Mirrors KikaiZahyo_Click, keeping the pair opposite and SugakuMinus in step with it.
    ''' </summary>
    Private Sub SugakuZahyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SugakuZahyo.Click
        If SugakuZahyo.Checked = True Then
            KikaiZahyo.Checked = False
            SugakuMinus = -1
        End If
        If SugakuZahyo.Checked = False Then
            KikaiZahyo.Checked = True
            SugakuMinus = 1
        End If
    End Sub

    ''' <summary>
    ''' Hides the drawing and enables SuFile, so the file export is reached only after this table
    ''' view is chosen.
    ''' </summary>
    Private Sub SuHyou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuHyou.Click
        SuHyou.Enabled = False
        DrawP.Visible = False
        SuFile.Enabled = True
    End Sub

    ''' <summary>
    ''' Same key filter as CamHaba, but passes 12 to InpFloat.
    ''' </summary>
    Private Sub UcamStart_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UcamStart.KeyPress
        Dim cawd, CurAscW, KeyStr, KeyR As String
        Dim AscW As Short
        AscW = CShort(Asc(e.KeyChar))
        KeyR = CStr(Chr(AscW))
        cawd = Chr(8)
        CurAscW = Chr(13)
        If KeyR = CurAscW Then
            GoTo L0010
        End If
        InpFloat(UcamStart, 12, KeyR, 0)
        AscW = 0
        e.Handled = True
        Exit Sub
L0010:
    End Sub

    Private Sub UcamStart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcamStart.LostFocus
        TempText = ""
        ' Pads the text to nine characters with leading spaces before Val parses it into
        ' UcamStartV.
        UcamStart.Text = VB6.Format(UcamStart.Text, "@@@@@@@@@")
        UcamStartV = Val(UcamStart.Text)
    End Sub

End Class
