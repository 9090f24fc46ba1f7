' Solves the three adjustable spacings of a four-group lens so that groups 1 to 3 supply ZtargetV
' divided by group 4's magnification, then draws an original-versus-result table into a bitmap
' shown on Tansaku.Kekka. Each group's surface range is reduced through Gauss to a focal length
' and principal-point shifts. A quadratic in the middle separation then yields two candidates
' whose three gaps sum to their original total. The candidate whose middle gap moves least is
' kept, and the other can be shown as a reference column. Th is altered while candidates are
' evaluated and restored before return, leaving the result in DataMemory row 0 and ThTemp.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module DEFINI
    ''' <summary>
    ''' Takes no arguments. Inputs come from Th, Bt, Efl, BETA, Msurf, FcsNbrV, BariNbrV, CompeNbrV,
    ''' BfGivenV, ZtargetV, ZpOther and Gunsu; outputs go to the Tansaku.Kekka image, DataMemory and
    ''' ThTemp.
    ''' </summary>
    Public Sub ZoomPosTan4()
        '****************************************************************
        '*      [ZoomPosTan]                                   ver 1.0   *
        '*             (Version 4) Tangential Condition F4のため改造     *
        '*                                       1992.5.19              *
        '****************************************************************

        Dim Loop1, Loop2, LoopC1, Mpos, JJ, Arazan, I, Lsurf As Short
        ' Per-group values taken from each Gauss result: Fl is -1/GC, Hf is (GD-1)/GC and Hb is
        ' (1-GA)/GC. When a group's GC is 0 its Hf and Hb are never assigned and stay at 0.
        Dim Hf1, Fl1, Hb1, Hf2, Fl2, Hb2, Hf3, Fl3, Hb3, Hf4, Fl4, Hb4, Beta123 As Double
        ' These saved values are declared As Object, so the arithmetic and comparisons that use
        ' them are late-bound, which Option Strict Off permits.
        Dim OrgTh1, OrgTh0, OrgTh2 As Object
        Dim OrgTh3 As Double
        Dim Efl2 As Object
        Dim Mag, Bimg, Fl2b, Bfl2, S4 As Double
        Dim Wstr1 As String
        Dim Lall, Lfront, Lrest, Hh3, Hh2, Hh, Beta3, ThM1, Xr1, Xr2, ThM2, Dx1, Chk, Dx2, DP, Dev1, Dev2, OrgThL As Double
        Dim GC, GA, GB, GD, TtlA As Double
        Dim Hf4b, Fl4b, Hb4b, Bf4a, Ff4, Bf4, Beta4, Bf1, SumTh As Double
        Dim K, KK As Short
        Dim Efl1, Bfl1, HfT1, HbT1 As Double
        Dim AltTh1, AltTh2, AltTh3, AltEfl, AltBfl, AltMag, AltSum As Object
        Dim HfT2, HbT2 As Double
        Dim Wstr2, BFC, Wstr3 As String
        Dim OIDist, OIOrg As Double
        Dim Pa, Ha, Ua, Pc As Double
        Dim Wstr As String

        'グラフィックウィンドウを作成
        Const G_WIDTH As Integer = 635  'グラフィック幅
        Const G_HEIGHT As Integer = 245  'グラフィック高さ
        ' The bitmap is handed to Tansaku.Kekka.Image on both exit paths, so it is not disposed
        ' here, unlike G, F and B.
        Dim BMP As New Bitmap(G_WIDTH, G_HEIGHT)
        Dim G As Graphics = Graphics.FromImage(BMP)
        '全体を白にする
        G.Clear(Color.White)

        'フォントと色の設定
        Dim F As New Font("ＭＳ 明朝", 10, FontStyle.Regular)  'フォント
        Dim B As New SolidBrush(Color.Black)  'ブラシ

        Dim AA As New SizeF  'サイズ区分
        Dim X1, Y1 As Single
        Wstr = ""

        'メッセージの編集
        Wstr = "探索結果"
        'メッセージの大きさを計測
        AA = G.MeasureString(Wstr, F)
        ' Only the measured height is used, as the spacing between table rows; the measured
        ' heading text itself is never drawn.
        Dim S_WIDTH As Single = AA.Width
        Dim S_HEIGHT As Single = AA.Height

        ' Surface ranges are group 1 = 1..Loop2, group 2 = LoopC1..Mpos, group 3 = JJ..Arazan and
        ' group 4 = I..Lsurf. The gaps to be solved are Th(Loop2), Th(Mpos) and Th(Arazan), the
        ' spacings after groups 1, 2 and 3.
        Loop1 = 1
        Loop2 = FcsNbrV
        LoopC1 = Loop2 + 1
        Mpos = BariNbrV
        JJ = Mpos + 1
        Arazan = CompeNbrV
        I = Arazan + 1
        Lsurf = Msurf - 1

        ' TTL(0) covers the whole system and TTL(1) to TTL(4) each cover one group. These lengths
        ' feed Lfront, Lall, Hh2 and Hh3 below.
        Call CalcTTL(TTL(0), 1, Msurf - 1)
        Call CalcTTL(TTL(1), Loop1, Loop2)
        Call CalcTTL(TTL(2), LoopC1, Mpos)
        Call CalcTTL(TTL(3), JJ, Arazan)
        Call CalcTTL(TTL(4), I, Lsurf)

        ' The originals are saved because candidate solutions are written into Th and must be
        ' undone at the end, and Th(0) must also be undone on the D<0 exit.
        OrgTh0 = Th(0)
        OrgTh1 = Th(Loop2)
        OrgTh2 = Th(Mpos)
        OrgTh3 = Th(Arazan)
        OrgThL = Th(Msurf - 1)
        ' An object distance of 1E8 or more is treated as infinite and zeroed. That zero later
        ' makes the Obj Dist row print Infinite and suppresses the O-I and Mag rows.
        If OrgTh0 >= 100000000.0# Then
            Th(0) = 0.0#
        End If
        ' The three solved gaps must keep this sum, because the third gap is always set to DP
        ' minus the other two. Example: originals 5, 10 and 3 give DP 18, so new gaps of 7 and 8
        ' force the third to 3.
        DP = OrgTh1 + OrgTh2 + OrgTh3

        ' A multi-surface group 4 uses its own paraxial data to find S4 for an image at Bimg. A
        ' single-surface group 4 is given no power (Fl4 = 1E15) and S4 = -Bimg.
        If I <> Lsurf Then
            Call Gauss(I, Lsurf, GA, GB, GC, GD)
            If GC <> 0.0# Then
                Fl4 = -1.0# / GC
                Hf4 = (GD - 1.0#) / GC
                Hb4 = (1.0# - GA) / GC
                Bimg = Bt(0) + BfGivenV
                ' The imaging equation is solved for the object side, 1/s = 1/Fl4 - 1/(Bimg -
                ' Hb4), and the result is then shifted by Hf4. Example: Fl4 = 50 and Bimg - Hb4 =
                ' 100 give 1/s = 0.01, so s = 100 and S4 = 100 - Hf4.
                S4 = 1.0# / Fl4 - 1.0# / (Bimg - Hb4)
                S4 = 1.0# / S4 - Hf4
            Else
                ' GC = 0 means group 4 has no power, so S4 is the group's length plus Bimg,
                ' negated.
                Bimg = Bt(0) + BfGivenV
                Call CalcTTLA(TtlA, I, Lsurf)
                S4 = -(Bimg + TtlA)
                Fl4 = 1.0E+15
            End If
        Else
            Bimg = Bt(0) + BfGivenV
            S4 = -Bimg
            Fl4 = 1.0E+15
        End If

        ' GC still holds group 4's value here. If Gauss was not called (single-surface group 4),
        ' GC keeps its initial 0, and Beta4 becomes 1.
        If GC <> 0.0# Then
            Fl4b = -1.0# / GC
            Hf4b = (GD - 1.0#) / GC
            Hb4b = (1.0# - GA) / GC
            Ff4 = GD / GC
            Bf4a = -GA / GC
            Bf4 = Bf4a
            Ha = 1.0#
            Ua = 0.0#
            ' A ray of height 1 and slope 1/S4 is pushed through group 4's GA..GD. Then -Pa/Pc is
            ' the distance behind the group at which its height returns to zero.
            Ua = 1.0# / S4
            Pa = GA * Ha + GB * Ua
            Pc = GC * Ha + GD * Ua
            Bf4 = -Pa / Pc
            ' Group 4's magnification is the ratio of the image distance to the object distance,
            ' each measured from its principal point.
            Beta4 = -(Bf4 - Hb4b) / (S4 + Hf4b)
        Else
            Beta4 = 1.0#
        End If

        ' If group 1 has no power, its Bf1 and Fl1 get the 1E15 sentinel, which pushes Lfront and
        ' Beta3 to extreme values.
        Call Gauss(1, Loop2, GA, GB, GC, GD)
        If GC <> 0.0# Then
            Bf1 = -GA / GC
            Fl1 = -1.0# / GC
            Hf1 = (GD - 1.0#) / GC
            Hb1 = (1.0# - GA) / GC
        Else
            Bf1 = 1.0E+15
            Fl1 = 1.0E+15
        End If

        Call Gauss(LoopC1, Mpos, GA, GB, GC, GD)
        If GC <> 0.0# Then
            Fl2 = -1.0# / GC
            Hf2 = (GD - 1.0#) / GC
            Hb2 = (1.0# - GA) / GC
        Else
            Fl2b = 1.0E+15
            Fl2 = 1.0E+15
        End If
        ' Group 2's length is TTL(2) corrected by Hb2 - Hf2. With GC = 0 both shifts stay 0, so
        ' Hh2 equals TTL(2).
        Hh2 = TTL(2) + Hb2 - Hf2

        Call Gauss(JJ, Arazan, GA, GB, GC, GD)
        If GC <> 0.0# Then
            Fl3 = -1.0# / GC
            Hf3 = (GD - 1.0#) / GC
            Hb3 = (1.0# - GA) / GC
        Else
            Fl3 = 1.0E+15
        End If
        Hh3 = TTL(3) + Hb3 - Hf3

        ' The target divided by group 4's share is what groups 1 to 3 must supply. Dividing that
        ' by Fl1 gives the Beta3 used in the quadratic.
        Beta123 = ZtargetV / Beta4
        Beta3 = Beta123 / Fl1
        ' Lfront locates group 1's back point from the first surface and Lall locates group 4's
        ' object point. Lrest is the length between them, and Hh is what remains after groups 2
        ' and 3's own lengths.
        Lfront = TTL(1) + Bf1
        Lall = TTL(0) - TTL(4) - S4
        Lrest = Lall - Lfront
        Hh = Lrest - Hh2 - Hh3
        Lfront = TTL(1) + Bf1
        Lall = TTL(0) - TTL(4) - S4
        Lrest = Lall - Lfront
        ' These are the coefficients of x^2 + GB*x + GC = 0, where x is the principal-point
        ' separation between groups 2 and 3. GA to GD are reused as scratch because group 3's
        ' Gauss values are no longer needed.
        GB = -Hh
        GC = Hh * (Fl2 + Fl3) + (Beta3 - 1.0#) * (Beta3 - 1.0#) * Fl2 * Fl3 / Beta3
        GD = GB * GB - 4.0# * GC

        ' No real separation exists. Only Th(0) needs restoring on this exit, because no gap has
        ' been written yet.
        If GD < 0.0# Then
            X1 = 8.0
            Y1 = 8.0
            ' Language "ENG" selects the English text; any other value gives the Japanese text.
            If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                'メッセージの編集
                Wstr = "   ??? Indeterminate(D<0)" + vbCrLf + _
                       "   Check the condition."
            Else
                'メッセージの編集
                Wstr = "   ??? 解が求められません(D<0)" + vbCrLf + _
                       "   探索条件の指定を再検討して下さい"
            End If
            G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            ' The image carrying only the error message is still shown.
            Tansaku.Kekka.Image = BMP
            Th(0) = OrgTh0
            G.Dispose() : F.Dispose() : B.Dispose()
            Exit Sub

        End If

        ' Both roots are kept as candidates. Example: Hh = 30 and GC = 200 give GD = 100, so the
        ' roots are 20 and 10.
        Xr1 = (-GB + System.Math.Sqrt(GD)) / 2.0#
        Xr2 = (-GB - System.Math.Sqrt(GD)) / 2.0#
        ' Each principal-point separation is converted to the vertex gap Th(Mpos) by adding Hb2
        ' and subtracting Hf3.
        ThM1 = Xr1 + Hb2 - Hf3
        ThM2 = Xr2 + Hb2 - Hf3

        ' Dx sets the first gap for each root through Th(Loop2) = Bf1 - Dx - Hf2.
        Dx1 = ((Beta3 - 1.0#) * Xr1 + Hh) / (Beta3 - 1.0# - Beta3 * Xr1 / Fl2)
        Chk = Hh + Dx1 - Xr1
        Dx2 = ((Beta3 - 1.0#) * Xr2 + Hh) / (Beta3 - 1.0# - Beta3 * Xr2 / Fl2)
        Chk = Hh + Dx2 - Xr2

        ' The first candidate is written into Th so that Gauss over the whole system sees it;
        ' Th(Arazan) absorbs the remainder of DP.
        Th(Loop2) = Bf1 - Dx1 - Hf2
        Th(Mpos) = ThM1
        Th(Arazan) = DP - Th(Loop2) - Th(Mpos)

        SumTh = 0.0#
        ' This sums every internal spacing 1..Msurf-2, excluding the object distance Th(0) and
        ' Th(Msurf-1).
        For K = 1 To Msurf - 2
            SumTh = SumTh + Th(K)
        Next

        ' This is the whole-system result for the candidate. Efl (-1/GC) and Bfl (-GA/GC) are what
        ' the table shows as E.F.L. and Image Dist.
        Call Gauss(1, Msurf - 1, GA, GB, GC, GD)
        Efl1 = -1.0# / GC
        Bfl1 = -GA / GC
        HfT1 = (GD - 1.0#) / GC
        HbT1 = (1.0# - GA) / GC
        ' Mag is reset to 0 for each candidate and nothing here assigns it otherwise, so the Mag
        ' row and DataMemory(0, 11) receive 0.
        Mag = 0.0#
        ' This is how far the candidate's middle gap lies from the original; the candidate with
        ' the smaller distance is kept.
        Dev1 = System.Math.Abs(ThM1 - OrgTh2)
        ' Candidate 1 is parked in the Alt values, which end up holding whichever candidate is
        ' rejected.
        AltTh1 = Th(Loop2)
        AltTh2 = Th(Mpos)
        AltTh3 = Th(Arazan)
        AltEfl = Efl1
        AltBfl = Bfl1
        AltMag = Mag
        AltSum = SumTh

        Th(Loop2) = Bf1 - Dx2 - Hf2
        Th(Mpos) = ThM2
        Th(Arazan) = DP - Th(Loop2) - Th(Mpos)

        SumTh = 0.0#
        For K = 1 To Msurf - 2
            SumTh = SumTh + Th(K)
        Next

        Call Gauss(1, Msurf - 1, GA, GB, GC, GD)
        Efl2 = -1.0# / GC
        Bfl2 = -GA / GC
        HfT2 = (GD - 1.0#) / GC
        HbT2 = (1.0# - GA) / GC
        Mag = 0.0#
        Dev2 = System.Math.Abs(ThM2 - OrgTh2)
        ' If candidate 2 is strictly closer, it stays in Th and in Efl2/Bfl2, and Alt keeps
        ' candidate 1. Otherwise, including a tie, candidate 2 moves to Alt and candidate 1 is
        ' rewritten. Example: original 10, ThM1 12 and ThM2 7 give Dev1 2 and Dev2 3, so candidate
        ' 1 wins.
        If Dev1 > Dev2 Then
        Else
            AltTh1 = Th(Loop2)
            AltTh2 = Th(Mpos)
            AltTh3 = Th(Arazan)
            AltEfl = Efl2
            AltBfl = Bfl2
            AltMag = Mag
            AltSum = SumTh
            ' Re-evaluation is needed because Efl2, Bfl2 and SumTh are read below as the chosen
            ' solution's values.
            Th(Loop2) = Bf1 - Dx1 - Hf2
            Th(Mpos) = ThM1
            Th(Arazan) = DP - Th(Loop2) - Th(Mpos)

            SumTh = 0.0#
            For K = 1 To Msurf - 2
                SumTh = SumTh + Th(K)
            Next

            Call Gauss(1, Msurf - 1, GA, GB, GC, GD)
            Efl2 = -1.0# / GC
            Bfl2 = -GA / GC
            HfT2 = (GD - 1.0#) / GC
            HbT2 = (1.0# - GA) / GC
            Mag = 0.0#
        End If

        ' ZpOther 0 draws two columns, original and result; any other value adds a column for the
        ' rejected candidate. The header sits at 8 + S_HEIGHT, and each row below advances Y1 by
        ' one text height.
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 = 8.0 + S_HEIGHT

                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    'メッセージの編集
                    Wstr = "             (Original Data)   Fixed Data"
                Else
                    'メッセージの編集
                    Wstr = "             (     原データ)  探 索 結 果"
                End If
                '描画
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                'メッセージの編集
                X1 = 8.0 : Y1 = 8.0 + S_HEIGHT

                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    'メッセージの編集
                    Wstr = "             (Original Data)   Fixed Data  Another Solution"
                Else
                    'メッセージの編集
                    Wstr = "             (     原データ)  探 索 結 果  棄却解の参考表示"
                End If
                '描画
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select


        ' Both columns print Infinite when Th(0) is 0 or at least 1E8. An infinite original
        ' arrives here as 0 because of the earlier zeroing.
        If Th(0) = 0.0# Or Th(0) >= 100000000.0# Then
            If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                Wstr1 = "     Infinite"
                Wstr2 = "     Infinite"
            Else
                Wstr1 = "       無限遠"
                Wstr2 = "       無限遠"
            End If
        Else
            ' Formatting takes two steps: five decimals, then the @ placeholders right-align the
            ' text in a 13-character field. For example, 12.5 becomes "12.50000" with five leading
            ' spaces.
            Wstr1 = VB6.Format(Th(0), "0.00000")
            Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
            Wstr2 = VB6.Format(OrgTh0, "0.00000")
            Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
        End If
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT

                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    '"Obj Dist:  (     Infinite)     Infinite"
                    Wstr = "  Obj Dist:  " + "(" + Wstr2 + ")" + Wstr1
                Else
                    '"Obj Dist:  (     Infinite)     Infinite"
                    Wstr = "  物点距離:  " + "(" + Wstr2 + ")" + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                ' The object distance is the same for both candidates, so the alternate column
                ' repeats Wstr1.
                If ComAnalysis.Language = "ENG" Then
                    Wstr = "  Obj Dist:  " & _
                    "(" + Wstr2 + ")" + Wstr1 + Wstr1
                Else
                    Wstr = "  物点距離:  " & _
                    "(" + Wstr2 + ")" + Wstr1 + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select


        ' Rows for the first and third gaps are printed only when Gunsu is 4; the middle-gap row
        ' is always printed.
        If Gunsu = 4 Then
            ' The surface number is padded to two characters, so 7 becomes " 7".
            Wstr3 = VB6.Format(Loop2, "#0")
            Wstr3 = VB6.Format(Wstr3, "@@")
            Wstr1 = VB6.Format(Th(Loop2), "0.00000")
            Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
            Wstr2 = VB6.Format(OrgTh1, "0.00000")
            Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
            Select Case ZpOther
                Case 0
                    'メッセージの編集
                    X1 = 8.0 : Y1 += S_HEIGHT


                    If ComAnalysis.Language = "ENG" Then
                        ' "  Th(1)  :  (            )    Infinite"
                        Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1
                    Else
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1
                    End If
                    G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
                Case Else
                    ' The alternate column shows the rejected candidate's first gap.
                    BFC = VB6.Format(AltTh1, "0.00000")
                    BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                    'メッセージの編集
                    X1 = 8.0 : Y1 += S_HEIGHT

                    If ComAnalysis.Language = "ENG" Then
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                    Else
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                    End If
                    G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            End Select
        End If
        Wstr3 = VB6.Format(Mpos, "0")
        Wstr3 = VB6.Format(Wstr3, "@@")
        Wstr1 = VB6.Format(Th(Mpos), "0.00000")
        Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
        Wstr2 = VB6.Format(OrgTh2, "0.00000")
        Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then
                    '"  Th(1)  :  (            )    Infinite"
                    Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1
                Else
                    '"  Th(1)  :  (            )    Infinite"
                    Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                ' The alternate column shows the rejected candidate's middle gap.
                BFC = VB6.Format(AltTh2, "0.00000")
                BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then
                    '"  Th(1)  :  (            )    Infinite"
                    Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                Else
                    '"  Th(1)  :  (            )    Infinite"
                    Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select

        If Gunsu = 4 Then

            Wstr3 = VB6.Format(Arazan, "0")
            Wstr3 = VB6.Format(Wstr3, "@@")
            Wstr1 = VB6.Format(Th(Arazan), "0.00000")
            Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
            Wstr2 = VB6.Format(OrgTh3, "0.00000")
            Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
            Select Case ZpOther
                Case 0
                    'メッセージの編集
                    X1 = 8.0 : Y1 += S_HEIGHT


                    If ComAnalysis.Language = "ENG" Then
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1
                    Else
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1
                    End If
                    G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
                Case Else
                    ' The alternate column shows the rejected candidate's third gap.
                    BFC = VB6.Format(AltTh3, "0.00000")
                    BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                    'メッセージの編集
                    X1 = 8.0 : Y1 += S_HEIGHT


                    If ComAnalysis.Language = "ENG" Then
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "  Th(" + Wstr3 + ")  :  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                    Else
                        '"  Th(1)  :  (            )    Infinite"
                        Wstr = "    第" + Wstr3 + "面:  " + "(" + Wstr2 + ")" + Wstr1 + BFC
                    End If
                    G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            End Select
        End If

        'ｻｰﾏｽﾞの合計
        '===========================
        SumTh = 0.0#
        ' This is the total of internal spacings for the chosen solution, shown against TTL(0) as
        ' the original.
        For K = 1 To Msurf - 2
            SumTh = SumTh + Th(K)
        Next
        Wstr1 = VB6.Format(SumTh, "0.00000")
        Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
        Wstr2 = VB6.Format(TTL(0), "0.00000")
        Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    Wstr = "  Total Th:  " & _
                    "(" + Wstr2 + ")" + Wstr1
                Else
                    Wstr = "    全  厚:  " & _
                    "(" + Wstr2 + ")" + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                BFC = VB6.Format(AltSum, "0.00000")
                BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    Wstr = "  Total Th:  " & _
                             "(" + Wstr2 + ")" + Wstr1 + BFC
                Else
                    Wstr = "    全  厚:  " & _
                             "(" + Wstr2 + ")" + Wstr1 + BFC
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select


        Wstr3 = VB6.Format(Msurf - 1, "#0")
        Wstr3 = VB6.Format(Wstr3, "@@")
        Wstr1 = VB6.Format(Bfl2, "0.00000")
        Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
        ' Image distance compares the chosen Bfl2 with the original Bt(0), with AltBfl in the
        ' third column.
        Wstr2 = VB6.Format(Bt(0), "0.00000")
        Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    Wstr = "Image Dist:  " & _
                               "(" + Wstr2 + ")" + Wstr1
                Else
                    Wstr = "  像点距離:  " & _
                               "(" + Wstr2 + ")" + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                BFC = VB6.Format(AltBfl, "0.00000")
                BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    Wstr = "Image Dist:  " & _
                               "(" + Wstr2 + ")" + Wstr1 + BFC
                Else
                    Wstr = "  像点距離:  " & _
                               "(" + Wstr2 + ")" + Wstr1 + BFC
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select

        ' The E.F.L. row shows the chosen Efl2 against the stored Efl(0), with AltEfl as the
        ' alternate.
        Wstr1 = VB6.Format(Efl2, "0.00000")
        Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
        Wstr2 = VB6.Format(Efl(0), "0.00000")
        Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
        Select Case ZpOther
            Case 0
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    '"    E.F.L.:  (     250.0000)    1000.0000"
                    Wstr = "    E.F.L.:  " & _
                                   "(" + Wstr2 + ")" + Wstr1
                Else
                    '"    E.F.L.:  (     250.0000)    1000.0000"
                    Wstr = "  焦点距離:  " & _
                                   "(" + Wstr2 + ")" + Wstr1
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
            Case Else
                BFC = VB6.Format(AltEfl, "0.00000")
                BFC = VB6.Format(BFC, "@@@@@@@@@@@@@")
                'メッセージの編集
                X1 = 8.0 : Y1 += S_HEIGHT


                If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                    '"    E.F.L.:  (     250.0000)    1000.0000"
                    Wstr = "    E.F.L.:  " + _
                                   "(" + Wstr2 + ")" + Wstr1 + BFC
                Else
                    '"    E.F.L.:  (     250.0000)    1000.0000"
                    Wstr = "  焦点距離:  " + _
                                   "(" + Wstr2 + ")" + Wstr1 + BFC
                End If
                G.DrawString(Wstr, F, Brushes.Black, X1, Y1)
        End Select


        'メッセージの編集
        If Th(0) <> 0.0# Then

            ' These rows appear only for a finite object. O-I Dist sums the object distance,
            ' internal spacings and back distance; the original is TTL(0) + OrgTh0 + Bt(0).
            OIDist = SumTh + Th(0) + Bfl2
            Wstr1 = VB6.Format(OIDist, "0.00000")
            Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
            OIOrg = TTL(0) + OrgTh0 + Bt(0)
            Wstr2 = VB6.Format(OIOrg, "0.00000")
            Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
            'メッセージの編集
            X1 = 8.0 : Y1 += S_HEIGHT

            If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                Wstr = "  O-I Dist:  " & _
                    "(" + Wstr2 + ")" + Wstr1
            Else
                Wstr = "物像間距離:  " & _
                    "(" + Wstr2 + ")" + Wstr1
            End If
            G.DrawString(Wstr, F, Brushes.Black, X1, Y1)


            ' The result column prints Mag, which is 0 here, and the original column prints
            ' BETA(0).
            Wstr1 = VB6.Format(Mag, "0.00000")
            Wstr1 = VB6.Format(Wstr1, "@@@@@@@@@@@@@")
            Wstr2 = VB6.Format(BETA(0), "0.00000")
            Wstr2 = VB6.Format(Wstr2, "@@@@@@@@@@@@@")
            'メッセージの編集
            X1 = 8.0 : Y1 += S_HEIGHT

            If ComAnalysis.Language = "ENG" Then ' Add (2004.8.4 )
                Wstr = "    Mag   :  " & _
                      "(" + Wstr2 + ")" + Wstr1
            Else
                Wstr = "近軸横倍率:  " & _
                    "(" + Wstr2 + ")" + Wstr1
            End If
            G.DrawString(Wstr, F, Brushes.Black, X1, Y1)

        End If

        ' Row 0 of DataMemory records the object distance, the three gap surface numbers, their
        ' new values, total spacing, image distance, focal length and Mag.
        DataMemory(0, 1) = Th(0)

        ' An infinite object, held as 0 during the computation, is stored as 1E15 both here and in
        ' the ThTemp copy below.
        If Th(0) = 0.0# Then
            Th(0) = 1.0E+15
            DataMemory(0, 1) = 1.0E+15
        End If
        DataMemory(0, 2) = Loop2
        DataMemory(0, 3) = Mpos
        DataMemory(0, 4) = Arazan
        DataMemory(0, 5) = Th(Loop2)
        DataMemory(0, 6) = Th(Mpos)
        DataMemory(0, 7) = Th(Arazan)
        DataMemory(0, 8) = SumTh
        DataMemory(0, 9) = Bfl2
        DataMemory(0, 10) = Efl2
        DataMemory(0, 11) = Mag

        ' ThTemp must receive the solved spacings before Th is restored; reversing these steps
        ' would copy the originals instead.
        For KK = 0 To Msurf
            ThTemp(KK) = Th(KK)
        Next KK
        ' Th returns to its entry state, so callers see the solution only through ThTemp and
        ' DataMemory.
        Th(0) = OrgTh0
        Th(Loop2) = OrgTh1
        Th(Mpos) = OrgTh2
        Th(Arazan) = OrgTh3
        Th(Msurf - 1) = OrgThL

        ' The finished bitmap becomes the result image. The drawing objects are disposed, but the
        ' bitmap stays alive for the control.
        Tansaku.Kekka.Image = BMP
        G.Dispose() : F.Dispose() : B.Dispose()

    End Sub


End Module
