' Solves for new values of the spacing in front of an inner lens group (Th(e-1)) and the spacing
' behind it (Th(h)) so that the object-to-image distance meets a target. It validates the indices,
' then chooses one of three branches depending on whether surfaces lie before e and after h. Each
' branch gets two candidate spacing pairs from GetObjBack and keeps one. Th is patched temporarily
' so the full-system Gauss call can produce image distance, focal length and magnification. A
' two-column table is then drawn into a bitmap for Tansaku.Kekka, the result is saved to
' DataMemory and ThTemp, and the original Th values are put back.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module DEFINI
    ''' <summary>
    ''' Finds new spacings Th(e-1) and Th(h) so the object-to-image distance equals ZtargetV,
    ''' then draws an original/corrected table and stores the results in DataMemory row 0 and
    ''' ThTemp. Ercheck returns 0 on success or 1 to 6 for a rejected input; a failure with BLs4
    ''' &lt;&gt; 0 leaves Ercheck at 0. Th is left unchanged on every path; Update Th copies
    ''' ThTemp into it.
    ''' </summary>
    Public Sub InnerFocus(ByRef Ercheck)
        Dim cp As New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        Dim gr As System.Drawing.Graphics
        ' The table is drawn into a 635x245 bitmap that becomes Tansaku.Kekka.Image; the Finally
        ' block disposes it only when that handoff did not happen.
        Dim bm As New System.Drawing.Bitmap(635, 245)
        gr = System.Drawing.Graphics.FromImage(bm)
        Dim col As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        ' Every exit runs the Finally block, including each early Exit Sub for bad input or no
        ' solution, so the font, brush and graphics are always released.
        Try
        gr.Clear(System.Drawing.Color.White)
        Dim szf As System.Drawing.SizeF
        szf = New System.Drawing.SizeF()
        Dim ctr, y As Single
        Dim s As String = ""
        s = "探索結果"
        ' Only the measured height is used later, as the row pitch of the table.
        szf = gr.MeasureString(s, cp)
        Dim strWidth As Single = szf.Width
        Dim strHeight As Single = szf.Height
        Dim i, j, m, n As Double
        Dim e, h As Short
        Dim S3, Ztarget As Double

        Dim ITR As Short
        Dim s4, as4, Bs4, BFs4, BGs4, BHs4, BIs4 As Double
        Dim BKs4, BLs4 As Short
        Dim BMs4, BNs4, BOs4, BQs4, BRs4, BSs4, Pm, Ms As Double
        Dim SheetNo As String
        Dim GYA As Double
        Dim ws As String

        Dim U9, Q1 As Double

        Dim str As String
        Dim dum_str As String

        Dim Th2, Th3, K1, Zd2, Zd3, U1, U3, U1Here, U2Here, U3Here, TotalTh, Th4, ThL As Double


        ' Ercheck is set to 0 before any check, so a BLs4 failure further down returns with it
        ' still 0.
        Ercheck = 0

        ' e and h are surface indices for the moving group: Th(e-1) is the spacing in front of it
        ' and Th(h) the spacing behind it.
        e = BariNbrV : h = CompeNbrV : Ztarget = ZtargetV

        ' The ElseIf chain reports only the first failed check, in order 1 to 5. Testing e < 1
        ' first guarantees Rn(e-1, 1) is never read at index -1.
        If (e < 1) Then
            Ercheck = 1
        ElseIf (h > Msurf - 1) Then
            Ercheck = 2
        ElseIf (h <= e) Then
            Ercheck = 3
        ElseIf (Rn(e - 1, 1) <> 1) Then
            Ercheck = 4
        ElseIf (Rn(h, 1) <> 1) Then
            Ercheck = 5
        End If

        If Ercheck = 0 Then
            ' Runs only after the index checks pass, over surfaces e..h alone; a zero third output
            ' (i) is reported as code 6.
            Call Gauss(e, h, j, m, i, n)
            If (i = 0) Then Ercheck = 6
        End If

        ' Codes 1 to 5 share one message and code 6 has its own. Leaving here changes nothing in
        ' Th, ThTemp or DataMemory.
        If Ercheck <> 0 Then

            If (ComAnalysis.Language = "ENG") Then
                If Ercheck <> 6 Then
                    s = "Indication of the inner component is invalid."
                ElseIf Ercheck = 6 Then
                    s = "Power of the inner component is zero."
                End If
                s = s + vbCrLf + "Check the condition for the finite conjugate."
                MsgBox(s, , "Finite Position(Move Inner Component)")
            Else
                If Ercheck <> 6 Then
                    s = "   入力データが不適切です"
                ElseIf Ercheck = 6 Then
                    s = "  動作部のパワーが０のため調整不可"
                End If
                s = s + vbCrLf + "   算出条件の指定を再検討して下さい"
                MsgBox(s, , "内部補正")
            End If
            Exit Sub
        End If

        ' S3 is the original back distance; it is passed to GetObj and also subtracted when the
        ' target object distance is derived.
        S3 = Bt(0)

        ' Case 1 has surfaces ahead of the group (e > 1). Cases 2 and 3 have e = 1, where Th(e-1)
        ' is Th(0), the object distance itself. Case 3 also has h on the last surface, so nothing
        ' lies behind the group.
        If 1 < e Then 'case1
            ' as4 covers surfaces 1..Msurf-1, Bs4 the part before the group, s4 the group and BFs4
            ' the part behind it; as4 is later shown as the original total thickness.
            Call CalcTTL(as4, 1, Msurf - 1)
            Call CalcTTL(Bs4, 1, e - 1)
            Call CalcTTL(s4, e, h)
            Call CalcTTL(BFs4, h + 1, Msurf - 1)

            ' An object distance of 1E+15 is far above the 1E+08 limit that the table prints as
            ' Infinite. This first GetBack pass therefore runs with the object effectively at
            ' infinity.
            BGs4 = 1.0E+15
            Call GetBack(1, e - 1, BGs4, Bs4, BIs4)
            ' When h is the last surface nothing follows the group, so BHs4 is 0 rather than the
            ' result of GetObj.
            If h = Msurf - 1 Then BHs4 = 0 Else Call GetObj(h + 1, Msurf - 1, BHs4, S3, BFs4)
            GYA = Th(e - 1) + s4 + Th(h) - BHs4 - BIs4
            Call GetZtestType(e, h, GYA, s4, BIs4, BKs4, BLs4)

            ' Any nonzero BLs4 from GetZtestType stops the search before any candidate is
            ' computed.
            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            If h = Msurf - 1 Then BHs4 = 0 Else Call GetObj(h + 1, Msurf - 1, BHs4, S3, BFs4)
            ' This object distance would make object + original total + back distance equal
            ' Ztarget. For example, Ztarget 200, as4 50 and S3 30 give BGs4 = 120.
            BGs4 = Ztarget - as4 - S3
            ' GetBack is repeated with the finite object distance, so BIs4 and GYA now reflect the
            ' target instead of the infinite-object pass.
            Call GetBack(1, e - 1, BGs4, Bs4, BIs4)
            GYA = Th(e - 1) + s4 + Th(h) - BHs4 - BIs4

            ' GetObjBack is called twice, with BKs4 = 1 and then 2, giving two candidate
            ' front/rear pairs (BMs4, BNs4); either call failing aborts.
            BKs4 = 1
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)
            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            ' Candidate 1 becomes full spacings by adding the front-part term BIs4 to the front
            ' value and the rear-part term BHs4 to the rear value.
            BOs4 = BIs4 + BMs4 : BQs4 = BNs4 + BHs4
            BKs4 = 2
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)
            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            BRs4 = BIs4 + BMs4 : BSs4 = BNs4 + BHs4
            ' The candidate whose new Th(h) is closer to the current Th(h) wins, and a tie keeps
            ' candidate 1. With Th(h) = 10, BQs4 = 12 and BSs4 = 9, Pm = 2 and Ms = 1, so
            ' candidate 2 is used.
            Pm = Math.Abs(BQs4 - Th(h)) : Ms = Math.Abs(BSs4 - Th(h))

            If (Ms < Pm) Then
                BOs4 = BRs4
                BQs4 = BSs4
            End If
        ElseIf 1 = e And h <> Msurf - 1 Then 'case2
            Call CalcTTL(as4, 1, Msurf - 1)
            Call CalcTTL(s4, e, h)
            Call CalcTTL(BFs4, h + 1, Msurf - 1)

            Call GetObj(h + 1, Msurf - 1, BHs4, S3, BFs4)
            ' With no front part, GYA is the target minus the back distance, the rear part and its
            ' term. For example, 200 - 30 - 40 - 5 = 125.
            GYA = Ztarget - S3 - BFs4 - BHs4
            BKs4 = 1
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)

            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            ' No front part exists, so the front candidate is BMs4 alone with no BIs4 added.
            BOs4 = BMs4 : BQs4 = BNs4 + BHs4
            BKs4 = 2
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)

            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            BRs4 = BMs4 : BSs4 = BNs4 + BHs4
            Pm = Math.Abs(BQs4 - Th(h)) : Ms = Math.Abs(BSs4 - Th(h))

            If (Ms < Pm) Then
                BOs4 = BRs4
                BQs4 = BSs4
            End If

            BGs4 = BOs4
        ElseIf 1 = e And h = Msurf - 1 Then                  'case3
            Call CalcTTL(as4, 1, Msurf - 1)
            ' The group spans every surface here, so its thickness is the whole total and GYA is
            ' simply the target distance.
            s4 = as4

            GYA = Ztarget

            BKs4 = 1
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)

            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            ' Nothing surrounds the group, so the GetObjBack values are used directly as spacings.
            BOs4 = BMs4 : BQs4 = BNs4
            BKs4 = 2
            Call GetObjBack(e, h, GYA, s4, BMs4, BNs4, BKs4, BLs4)

            If (BLs4 <> 0) Then
                If (ComAnalysis.Language = "ENG") Then
                    ws = "Indeterminate !!!" + vbCrLf
                    ws = ws + "Check the condition for the finite conjugate."
                    MsgBox(ws, 48, "Finite Position (Move Inner Component)")
                Else
                    ws = "解が見つかりません" + vbCrLf
                    ws = ws + "算出条件の指定を再検討してください"
                    MsgBox(ws, 48, "内部移動")
                End If

                Exit Sub
            End If

            BRs4 = BMs4 : BSs4 = BNs4
            Pm = Math.Abs(BQs4 - Th(h)) : Ms = Math.Abs(BSs4 - Th(h))

            If (Ms < Pm) Then
                BOs4 = BRs4
                BQs4 = BSs4
            End If

            BGs4 = BOs4
        End If

        ' Keep the original object distance, front spacing, rear spacing and image distance for
        ' the "(original)" column and the restore at the end. When e = 1, Th3 and Th2 hold the
        ' same value.
        Th3 = Th(0)
        Th2 = Th(e - 1)
        K1 = Th(h)
        ThL = Th(Msurf - 1)

        ' Th(0) is written first. When e = 1 the Th(e-1) write lands on the same element with the
        ' same value.
        Th(0) = BGs4 : Th(e - 1) = BOs4 : Th(h) = BQs4

        ' This copy is taken before Th(Msurf-1) may be replaced with the computed image distance
        ' below.
        For ITR = 0 To Msurf - 1
            ThTemp(ITR) = Th(ITR)
        Next

        ' Called only after Th holds the new spacings, so its outputs describe the corrected
        ' system.
        Call Gauss(1, Msurf - 1, j, m, i, n)

        ' U3Here is shown as the new focal length and U1Here as the new image distance. -j/i is
        ' the image distance for an infinite object, and U1 is the reference point for the finite
        ' case.
        U3Here = -1 / i : U1Here = -j / i : U2Here = (n - 1) / i
        U1 = (1 - j) / i : U3 = 0

        ' For a finite object distance (nonzero and below 1E+08), U1Here is replaced with the
        ' finite-conjugate image distance and U3 with the magnification; otherwise U3 stays 0.
        ' Example: i = -0.01, j = 1, n = 1 gives U2Here = 0 and U1 = 0. With Th(0) = 200, U9 = 200
        ' and -i - 1/U9 = 0.005, so U1Here = 200 and U3 = -1.
        If Th(0) <> 0 And Th(0) < 1.0E+08 Then
            U9 = Th(0) + U2Here : Q1 = -i - 1 / U9 : U1Here = U1 + 1 / (-i - 1 / U9)
            Th(Msurf - 1) = U1Here
            U3 = -(U1Here - U1) / U9
        End If

        ' y starts at 0 and every row adds strHeight before drawing, so each line of the table is
        ' one row below the previous one.
        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "             (Original Data)   Fixed Data"
        Else
            s = "             (     原データ)  補 正 結 果"
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        ' Zero or 1E+08 and above prints as Infinite. A magnitude of 1E+05 or more, or 1E-05 or
        ' less, uses scientific notation; other values get five decimals. The @ format
        ' right-aligns the text in 13 characters.
        If Th3 = 0 Or Th3 >= 1.0E+08 Then
            If (ComAnalysis.Language = "ENG") Then
                str = "     Infinite"
            Else
                str = "       無限遠"
            End If
        ElseIf Math.Abs(Th3) >= 100000.0# Or Math.Abs(Th3) <= 0.00001 Then
            str = VB6.Format(Th3, "0.000000E+00")
            str = VB6.Format(str, "@@@@@@@@@@@@@")
        Else
            str = VB6.Format(Th3, "0.00000")
            str = VB6.Format(str, "@@@@@@@@@@@@@")
        End If

        If Th(0) = 0 Or Th(0) >= 1.0E+08 Then
            If (ComAnalysis.Language = "ENG") Then
                dum_str = "     Infinite"
            Else
                dum_str = "       無限遠"
            End If
        ElseIf Math.Abs(Th(0)) >= 100000.0# Or Math.Abs(Th(0)) <= 0.00001 Then
            dum_str = VB6.Format(Th(0), "0.000000E+00")
            dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        Else
            dum_str = VB6.Format(Th(0), "0.00000")
            dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        End If

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "  Obj Dist:  (" & str & ")" & dum_str
        Else
            s = "  物点距離:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        ' RSet pads the surface index to two characters. The zero test keeps an exact 0 out of
        ' scientific notation.
        SheetNo = RSet((e - 1).ToString, 2) : dum_str = VB6.Format(Th(e - 1), "0.00000")

        If Th(e - 1) = 0 Then
        ElseIf Math.Abs(Th(e - 1)) >= 100000.0# Or Math.Abs(Th(e - 1)) <= 0.00001 Then
            dum_str = VB6.Format(Th(e - 1), "0.000000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(Th2, "0.00000")
        If Th2 = 0 Then
        ElseIf Math.Abs(Th2) >= 100000.0# Or Math.Abs(Th2) < 0.00001 Then
            str = VB6.Format(Th2, "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "  Th(" + SheetNo + ")  :  (" & str & ")" + dum_str
        Else
            s = "    第" + SheetNo + "面:  (" & str & ")" + dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        SheetNo = RSet(h.ToString, 2) : dum_str = VB6.Format(Th(h), "0.00000")

        If Th(h) = 0 Then
        ElseIf Math.Abs(Th(h)) >= 100000.0# Or Math.Abs(Th(h)) < 0.00001 Then
            dum_str = VB6.Format(Th(h), "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(K1, "0.00000")
        If K1 = 0 Then
        ElseIf Math.Abs(K1) >= 100000.0# Or Math.Abs(K1) < 0.00001 Then
            str = VB6.Format(K1, "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "  Th(" + SheetNo + ")  :  (" & str & ")" + dum_str
        Else
            s = "    第" + SheetNo + "面:  (" & str & ")" + dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        ' Zd2 is how far the rear spacing shrank. With K1 = 10 and a new Th(h) of 8, Zd2 = 2. The
        ' original column shows Zd3, which is always 0.
        Zd2 = -(Th(h) - K1) : dum_str = VB6.Format(Zd2, "0.00000")
        If Zd2 = 0 Then
        ElseIf Math.Abs(Zd2) >= 100000.0# Or Math.Abs(Zd2) < 0.00001 Then
            dum_str = VB6.Format(Zd2, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        Zd3 = -(K1 - K1) : str = VB6.Format(Zd3, "0.00000")
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "    Move  :  (" & str & ")" + dum_str
        Else
            s = "    移動量:  (" & str & ")" + dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        ' This sums the corrected Th(1..Msurf-2), leaving out the object distance Th(0) and the
        ' last spacing Th(Msurf-1).
        TotalTh = 0
        For ITR = 1 To Msurf - 2
            TotalTh = TotalTh + Th(ITR)
        Next

        dum_str = VB6.Format(TotalTh, "0.00000")
        If TotalTh = 0 Then
        ElseIf Math.Abs(TotalTh) >= 100000.0# Or Math.Abs(TotalTh) < 0.00001 Then
            dum_str = VB6.Format(TotalTh, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(as4, "0.00000")
        If as4 = 0 Then
        ElseIf Math.Abs(as4) >= 100000.0# Or Math.Abs(as4) < 0.00001 Then
            str = VB6.Format(as4, "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "  Total Th:  (" & str & ")" & dum_str
        Else
            s = "    全  厚:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        dum_str = VB6.Format(U1Here, "0.00000")
        If U1Here = 0 Then
        ElseIf Math.Abs(U1Here) >= 100000.0# Or Math.Abs(U1Here) < 0.00001 Then
            dum_str = VB6.Format(U1Here, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        ' The parenthesised original column reads the stored Bt(0), Efl(0) and BETA(0). The
        ' corrected column uses the values from the full-system Gauss call.
        str = VB6.Format(Bt(0), "0.00000")
        If Bt(0) = 0 Then
        ElseIf Math.Abs(Bt(0)) >= 100000.0# Or Math.Abs(Bt(0)) < 0.00001 Then
            str = VB6.Format(Bt(0), "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "Image Dist:  (" & str & ")" & dum_str
        Else
            s = "  像点距離:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        dum_str = VB6.Format(U3Here, "0.00000")
        If U3Here = 0 Then
        ElseIf Math.Abs(U3Here) >= 100000.0# Or Math.Abs(U3Here) < 0.00001 Then
            dum_str = VB6.Format(U3Here, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(Efl(0), "0.00000")
        If Efl(0) = 0 Then
        ElseIf Math.Abs(Efl(0)) >= 100000.0# Or Math.Abs(Efl(0)) < 0.00001 Then
            str = VB6.Format(Efl(0), "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "    E.F.L.:  (" & str & ")" & dum_str
        Else
            s = "  焦点距離:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        ' The new object-to-image distance is thickness plus object distance plus image distance.
        ' The original column adds the same three terms from as4, Th3 and Bt(0).
        Th4 = TotalTh + Th(0) + U1Here

        dum_str = VB6.Format(Th4, "0.00000")
        If Th4 = 0 Then
        ElseIf Math.Abs(Th4) >= 100000.0# Or Math.Abs(Th4) < 0.00001 Then
            dum_str = VB6.Format(Th4, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(as4 + Th3 + Bt(0), "0.00000")
        If as4 + Th3 + Bt(0) = 0 Then
        ElseIf Math.Abs(as4 + Th3 + Bt(0)) >= 100000.0# Or Math.Abs(as4 + Th3 + Bt(0)) < 0.00001 Then
            str = VB6.Format(as4 + Th3 + Bt(0), "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "  O-I Dist:  (" & str & ")" & dum_str
        Else
            s = "物像間距離:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)

        dum_str = VB6.Format(U3, "0.00000")
        If U3 = 0 Then
        ElseIf Math.Abs(U3) >= 100000.0# Or Math.Abs(U3) < 0.00001 Then
            dum_str = VB6.Format(U3, "0.00000E+00")
        End If
        dum_str = VB6.Format(dum_str, "@@@@@@@@@@@@@")
        str = VB6.Format(BETA(0), "0.00000")
        If BETA(0) = 0 Then
        ElseIf Math.Abs(BETA(0)) >= 100000.0# Or Math.Abs(BETA(0)) < 0.00001 Then
            str = VB6.Format(BETA(0), "0.00000E+00")
        End If
        str = VB6.Format(str, "@@@@@@@@@@@@@")

        ctr = 8 : y = y + strHeight
        If (ComAnalysis.Language = "ENG") Then
            s = "    Mag   :  (" & str & ")" & dum_str
        Else
            s = "近軸横倍率:  (" & str & ")" & dum_str
        End If
        gr.DrawString(s, cp, System.Drawing.Brushes.Black, ctr, y)
        Tansaku.Kekka.Image = bm

        ' Row 0 of DataMemory holds the target and the two indices (columns 1 to 3), the shift
        ' (4), the new spacings and object distance (5 to 7), the total (8), then image distance,
        ' focal length and magnification (9 to 11).
        DataMemory(0, 1) = Ztarget
        DataMemory(0, 2) = e
        DataMemory(0, 3) = h

        DataMemory(0, 4) = Zd2

        DataMemory(0, 5) = Th(e - 1)
        DataMemory(0, 6) = Th(h)
        DataMemory(0, 7) = Th(0)
        DataMemory(0, 8) = TotalTh
        DataMemory(0, 9) = U1Here
        DataMemory(0, 10) = U3Here
        DataMemory(0, 11) = U3

        ' This second copy runs through index Msurf, so ThTemp also gets Th(Msurf-1) after any
        ' image-distance update above.
        For ITR = 0 To Msurf
            ThTemp(ITR) = Th(ITR)
        Next ITR
        ' Th goes back to the original design; the result stays in ThTemp and DataMemory.
        Th(0) = Th3 : Th(e - 1) = Th2 : Th(h) = K1 : Th(Msurf - 1) = ThL

        ' The Update Th button is shown only when DemoFlag is 0.
        If (DemoFlag = 0) Then
            Tansaku.UpdateTh.Visible = True
            If (ComAnalysis.Language = "ENG") Then
                Tansaku.UpdateTh.Text = "Update Th"
            Else
                Tansaku.UpdateTh.Text = "データ更新"
            End If
        End If

        Finally
            col.Dispose() : gr.Dispose() : cp.Dispose()
            ' The bitmap must not be disposed while Tansaku.Kekka still displays it; it is freed
            ' only on paths that never reached the assignment.
            If Tansaku.Kekka.Image IsNot bm Then bm.Dispose()
        End Try
    End Sub
End Module
