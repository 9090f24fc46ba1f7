' Solves a finite-conjugate correction for the lens data in Th, shows the result as a before/after
' table drawn into a bitmap on the Tansaku form, and also reformats the current cell of the MIVIRO
' lens grid. Kuridasi uses CalcTTL and Gauss over surface ranges, either for the whole system or
' split at surface BariNbrV. It then solves a quadratic for two candidate spacing pairs and picks
' one. The candidates are written into the shared Th array only while the full-system Gauss pass
' and the table need them. The original values are saved first and restored on both the error and
' success paths. The corrected values survive only in ThTemp and DataMemory(0, 1..10).
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
	
	
	''' <summary>
	''' Ercheck is reset to 0 and set to 991 or 999 on failure. Any nonzero value shows a message
	''' box, skips the table and the DataMemory update, and leaves no image on the form.
	''' </summary>
	Public Sub Kuridasi( ByRef Ercheck As Object )

		Dim K1, Bari, HcheckY As Short
		Dim Ainv, C2inv, X2, Y2, a, b, C3inv, C2l, C2step, ThixStep, Bstep As Double
		Dim Hcon3, Hcon2, BthTemp, BFix, Delta, Delta2, BFix1, BFix2 As Double
		Dim ThixVearA1, ThixVearA2, ThixVearB1, ThixVearB2, Bl, Cinv, Hcon, Kon1 As Double
		Dim HcheckX, thix, BlTemp, BlStep, BThix, Bmizo, testd, Bb, Kuraidashi, BStep2 As Double
		Dim g_BstepT As Double
		Dim Thix1, Thix2, MemoThix As Double
        Thix2 = 0.0# : BStep2 = 0.0#
        Ercheck = 0

		Dim Bari1 As Short 

        '************ WINDOWS PHOTO 版 ************
        Dim bmp As System.Drawing.Bitmap
        Dim gr As System.Drawing.Graphics
        Dim fontTitl As System.Drawing.Font
        Dim brushb As System.Drawing.SolidBrush
        Dim fs As System.Drawing.SizeF      '文字列の横幅,高
        Dim StringX, StringY, CheckString As String
        Dim Xpoint, Ypoint As Single
        Dim title_ As String
        Dim charWidth, charHeight As Single
        '******************************************

        Bari1 = BariNbrV
        ' A Bari1 of 0 selects the mode where Th(0) and Th(Msurf-1) are solved; any index at or
        ' beyond Msurf-1 falls back to that mode. A nonzero Bari1 instead solves Th(0) and
        ' Th(Bari1).
        If Bari1 >= Msurf - 1 Then Bari1 = 0

        a = ZtargetV : g_BstepT = a
        BfGivenV = 0.0
        ' BfGivenV is cleared first, so Bmizo equals Bt(0). It is the reference for choosing
        ' between roots, and without a split it feeds g_BstepT.
        Bmizo = Bt(0) + BfGivenV
        ' TTL(0) covers surfaces 1..Msurf-1. With a split, TTL(1) and TTL(2) cover the two sides
        ' of Bari1, and TTL(2) enters g_BstepT below.
        CalcTTL(TTL(0), 1, Msurf - 1)
        If Bari1 <> 0 Then
            CalcTTL(TTL(1), 1, Bari1)
            CalcTTL(TTL(2), Bari1 + 1, Msurf - 1)
        End If

        ' These originals appear in the parenthesised column of the table and are written back to
        ' Th at the end of both exit paths.
        Thix1 = Th(0) : If Bari1 <> 0 Then Thix2 = Th(Bari1)
        MemoThix = Th(Msurf - 1)

        If Bari1 <> 0 Then
            Gauss(1, Bari1, X2, Y2, C2inv, Cinv)
            ' A zero C2inv would divide by zero in the formulas that follow, so 991 jumps straight
            ' to the error report.
            If C2inv = 0.0 Then Ercheck = 991 : GoTo ExitKuridasi
            Gauss(Bari1 + 1, Msurf - 1, X2, Y2, C2inv, Cinv)
            ' With a nonzero rear-group C2inv, ThixStep comes from that group's C2inv, Cinv and X2
            ' and from Bmizo. Otherwise it falls back to -(Bmizo + TTL(2)). Either way g_BstepT
            ' replaces a as the target for the front-group solve.
            If C2inv <> 0.0 Then
                C2l = -1 / C2inv
                C2step = (Cinv - 1) / C2inv
                Bb = (1 - X2) / C2inv
                testd = 1 / C2l - 1 / (Bmizo - Bb)
                ThixStep = 1 / testd - C2step
            Else
                ThixStep = -(Bmizo + TTL(2)) '*D
            End If
            g_BstepT = a - Bmizo - TTL(2) - ThixStep '*D
        End If
        If Bari1 = 0 Then
            Bari = Msurf - 1
            BThix = TTL(0)
        Else
            Bari = Bari1 : BThix = TTL(1)
        End If
        ' Bari is the last surface of the group being solved: Msurf-1 without a split, Bari1 with
        ' one. BThix is the matching TTL.
        Gauss(1, Bari, X2, Y2, C2inv, Cinv)
        If C2inv = 0.0 Then Ercheck = 991 : GoTo ExitKuridasi
        ' X2 is reused as target minus group thickness. Y2 and the reassigned C2inv become the
        ' coefficients of t² + Y2·t + C2inv = 0, and Cinv becomes its discriminant.
        Hcon2 = (Cinv - 1) / C2inv : Hcon3 = (1 - X2) / C2inv
        Ainv = -C2inv
        X2 = g_BstepT - BThix
        Y2 = Hcon2 - X2 + Hcon3
        C2inv = -(X2 + Hcon2 - Hcon3) / Ainv
        C2inv = Hcon2 * (Hcon3 - X2) - C2inv
        Cinv = Y2 * Y2 - 4 * C2inv
        ' 999 means the quadratic has no real root.
        If Cinv < 0.0 Then Ercheck = 999 : GoTo ExitKuridasi
        ' Each root A has a partner B = X2 - A, so A + B always equals X2. With a split, the
        ' candidate for Th(Bari1) is B plus ThixStep.
        ThixVearA1 = (-Y2 + Math.Sqrt(Cinv)) / 2
        ThixVearB1 = X2 - ThixVearA1
        If Bari1 <> 0 Then BFix1 = ThixVearB1 + ThixStep '*D
        ThixVearA2 = (-Y2 - Math.Sqrt(Cinv)) / 2
        ThixVearB2 = X2 - ThixVearA2
        If Bari1 <> 0 Then BFix2 = ThixVearB2 + ThixStep '*D
        ' Without a split, the pair whose B is nearer Bmizo wins. For example, with B1 = 12, B2 =
        ' 30 and Bmizo = 20, Delta is 8 and Delta2 is 10, so root 1 stays. Only a strictly larger
        ' Delta switches roots, so ties keep the + root.
        If Bari1 = 0 Then
            Delta = Math.Abs(ThixVearB1 - Bmizo)
            Delta2 = Math.Abs(ThixVearB2 - Bmizo)
            Bl = ThixVearA1 : BthTemp = ThixVearB1

            If Delta > Delta2 Then Bl = ThixVearA2 : BthTemp = ThixVearB2
        Else
            Delta = Math.Abs(BFix1 - Th(Bari1))
            Delta2 = Math.Abs(BFix2 - Th(Bari1)) : Bl = ThixVearA1 : BthTemp = ThixVearB1 : BFix = BFix1
            If Delta > Delta2 Then Bl = ThixVearA2 : BthTemp = ThixVearB2 : BFix = BFix2 '*D
        End If


        ' The candidates go into Th so that the full-system Gauss pass below sees them.
        Th(0) = Bl : If Bari1 = 0 Then Th(Msurf - 1) = BthTemp

        If Bari1 <> 0 Then Th(Bari1) = BFix
        Gauss(1, Msurf - 1, X2, Y2, C2inv, Cinv)

        '範囲算出のために、ダミーの系を作る計算
        BStep2 = -1 / C2inv
        Bstep = -X2 / C2inv
        C3inv = (Cinv - 1) / C2inv
        b = (1 - X2) / C2inv
        Kuraidashi = 0.0


        ' A Th(0) of 0 or at least 1e8 counts as infinite, the same rule the table uses. In that
        ' case this recalculation is skipped and Kuraidashi stays 0. Otherwise Bstep also
        ' overwrites Th(Msurf-1).
        If Th(0) <> 0.0 And Th(0) < 100000000.0 Then
            Kon1 = Th(0) + C3inv
            Hcon = -C2inv - 1 / Kon1
            Bstep = b + 1 / (-C2inv - 1 / Kon1)
            Th(Msurf - 1) = Bstep '訂正（２周目） 97.01.07
            Kuraidashi = -(Bstep - b) / Kon1
        End If

        '格納データの順序において変更 (2002 7/23)
ExitKuridasi:
        '************ WINDOWS PHOTO 版 ************
        bmp = New System.Drawing.Bitmap(635, 245)
        gr = System.Drawing.Graphics.FromImage(bmp)
        gr.Clear(System.Drawing.Color.White)
        fontTitl = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        brushb = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        fs = New System.Drawing.SizeF()
        CheckString = "" : CheckString = "探索結果"
        ' The height of this sample string sets the spacing between table rows.
        fs = gr.MeasureString(CheckString, fontTitl)
        charWidth = fs.Width
        charHeight = fs.Height
        ' For 999 the first message line is empty, so the text starts with a line break. Th is
        ' restored before the message box, so a failure leaves Th as it was.
        If Ercheck <> 0 Then
            If Ercheck = 991 Then
                If Language = "ENG" Then
                    CheckString = "The power of moved component is zero."
                Else
                    CheckString = "   繰り出し面の前のパワーがゼロです"
                End If
               
            Else
                CheckString = ""
                '  Illegal range value
            End If

            If Language = "ENG" Then
                CheckString = CheckString & vbCrLf & "   ??? Indeterminate"
                CheckString = CheckString & vbCrLf & "   Check the conditions for the finite conjugate."
            Else
                CheckString = CheckString & vbCrLf & "   ??? 解が求められません"
                CheckString = CheckString & vbCrLf & "   算出条件の指定を再検討して下さい"
            End If
            Th(0) = Thix1 : If Bari1 <> 0 Then Th(Bari1) = Thix2
            Th(Msurf - 1) = MemoThix
            If Language = "ENG" Then
                MsgBox(CheckString, 0, "Finite Position")
            Else
                MsgBox(CheckString, 0, "近距離補正")
            End If
            GoTo ExitKuridasi2
        End If

        ' Each row shows the original value in parentheses, then the corrected one. Rows start at
        ' 8 + charHeight and advance by charHeight.
        Xpoint = 0 + 8 : Ypoint = 0 + 8 + charHeight
        If Language = "ENG" Then
            CheckString = "             (Original Data)   Fixed Data"
        Else
            CheckString = "             (     原データ)  補 正 結 果"
        End If
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)
        ' Here 0 or at least 1e8 is displayed as infinite rather than as a number.
        If Thix1 = 0.0 Or Thix1 >= 100000000.0 Then
            If Language = "ENG" Then
                StringX = "     Infinite"
            Else
                StringX = "       無限遠"
            End If
        Else
            StringX = MojiForPri(Thix1, 13)
        End If
        If Th(0) = 0.0 Or Th(0) >= 100000000.0 Then
            If Language = "ENG" Then
                title_ = "     Infinite"
            Else
                title_ = "       無限遠"
            End If
        Else
            title_ = MojiForPri(Th(0), 13)
        End If
        If Language = "ENG" Then
            CheckString = "  Obj Dist:  (" & StringX & ")" & title_
        Else
            CheckString = "  物点距離:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        ' The split mode reports surface Bari1 and its move Th(Bari1) - Thix2. The variable thix
        ' keeps that move for DataMemory(0, 4).
        If Bari1 <> 0 Then
            StringY = VB6.Format(Bari1, "0") : StringY = VB6.Format(StringY, "@@")
            title_ = MojiForPri(Th(Bari1), 13) : StringX = MojiForPri(Thix2, 13)
            If Language = "ENG" Then
                CheckString = "  Th(" & StringY & ")  :  (" & StringX & ")" & title_
            Else
                CheckString = "    第" & StringY & "面:  (" & StringX & ")" & title_
            End If
            Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
            gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)
            StringY = VB6.Format(Bari1, "0") : StringY = VB6.Format(StringY, "@@")
            thix = Th(Bari1) - Thix2 : title_ = MojiForPri(thix, 13) : StringX = MojiForPri(0.0, 13)

            If Language = "ENG" Then
                CheckString = "    Move  :  (" & StringX & ")" & title_
            Else
                CheckString = "繰り出し量:  (" & StringX & ")" & title_
            End If
            Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
            gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)
        End If
        ' Without a split, the moved spacing is Th(Msurf-1), and its move is measured against
        ' MemoThix.
        If Bari1 = 0 Then
            StringY = VB6.Format((Msurf - 1), "#0") : StringY = VB6.Format(StringY, "@@")
            title_ = MojiForPri(Th(Msurf - 1), 13) : StringX = MojiForPri(MemoThix, 13)
            If Language = "ENG" Then
                CheckString = "  Th(" & StringY & ")  :  (" & StringX & ")" & title_
            Else
                CheckString = "    第" & StringY & "面:  (" & StringX & ")" & title_
            End If
            Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
            gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)
            StringY = VB6.Format((Msurf - 1), "#0") : StringY = VB6.Format(StringY, "@@")
            thix = Th(Msurf - 1) - MemoThix : title_ = MojiForPri(thix, 13) : StringX = MojiForPri(0.0, 13)

            If Language = "ENG" Then
                CheckString = "    Move  :  (" & StringX & ")" & title_
            Else
                CheckString = "繰り出し量:  (" & StringX & ")" & title_
            End If
            Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
            gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        End If

        ' The total sums Th(1)..Th(Msurf-2) while Th still holds the solved values. BThix is
        ' overwritten here, so DataMemory(0, 7) receives this sum.
        BThix = 0.0
        For K1 = 1 To Msurf - 2
            BThix = BThix + Th(K1)
        Next K1
        title_ = MojiForPri(BThix, 13) : StringX = MojiForPri(TTL(0), 13)
        If Language = "ENG" Then
            CheckString = "  Total Th:  (" & StringX & ")" & title_
        Else
            CheckString = "    全  厚:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        StringY = VB6.Format((Msurf - 1), "#0") : StringY = VB6.Format(StringY, "@@")
        title_ = MojiForPri(Bstep, 13) : StringX = MojiForPri(Bt(0), 13)

        If Language = "ENG" Then
            CheckString = "Image Dist:  (" & StringX & ")" & title_
        Else
            CheckString = "  像点距離:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        title_ = MojiForPri(BStep2, 13) : StringX = MojiForPri(Efl(0), 13)

        If Language = "ENG" Then
            CheckString = "    E.F.L.:  (" & StringX & ")" & title_
        Else
            CheckString = "  焦点距離:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        ' The corrected object-image distance is the inner total plus Th(0) plus Bstep. The
        ' original is TTL(0) + Thix1 + Bt(0).
        BlTemp = BThix + Th(0) + Bstep
        title_ = MojiForPri(BlTemp, 13)
        BlStep = TTL(0) + Thix1 + Bt(0) : StringX = MojiForPri(BlStep, 13)
        If Language = "ENG" Then
            CheckString = "  O-I Dist:  (" & StringX & ")" & title_
        Else
            CheckString = "物像間距離:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)

        title_ = MojiForPri(Kuraidashi, 13) : StringX = MojiForPri(0.0, 13)

        If Language = "ENG" Then
            CheckString = "    Mag   :  (" & StringX & ")" & title_
        Else
            CheckString = "近軸横倍率:  (" & StringX & ")" & title_
        End If
        Xpoint = 0 + 8 : Ypoint = Ypoint + charHeight
        gr.DrawString(CheckString, fontTitl, System.Drawing.Brushes.Black, Xpoint, Ypoint)
        'ここでDataMemoryを更新している
        DataMemory(0, 1) = a : HcheckY = Bari1 : If Bari1 = 0 Then HcheckY = Msurf - 1
        DataMemory(0, 2) = HcheckY : HcheckX = Thix2 : If Bari1 = 0 Then HcheckX = MemoThix
        DataMemory(0, 3) = HcheckX : DataMemory(0, 4) = thix : DataMemory(0, 5) = Th(HcheckY)
        DataMemory(0, 6) = Th(0) : DataMemory(0, 7) = BThix : DataMemory(0, 8) = Bstep
        DataMemory(0, 9) = BStep2 : DataMemory(0, 10) = Kuraidashi
        ' ThTemp receives Th(0..Msurf) while it still holds the corrected values, before the
        ' restore that follows.
        For HcheckY = 0 To Msurf '調整整数
            ThTemp(HcheckY) = Th(HcheckY)
        Next HcheckY
        'DEMO版では無効の処理
        If DemoFlag = 0 Then
            My.Forms.Tansaku.Controls.Item("UpdateTh").Visible = True
            If Language = "ENG" Then
                Tansaku.UpdateTh.Text = "Update Th"
            Else
                Tansaku.UpdateTh.Text = "データ更新"
            End If
        End If
        Th(0) = Thix1 : If Bari1 <> 0 Then Th(Bari1) = Thix2
        Th(Msurf - 1) = MemoThix
        ' The bitmap passes to the Kekka control and is not disposed on success; only the drawing
        ' objects are released.
        My.Forms.Tansaku.Kekka.Image = bmp
ExitKuridasi2:
        gr.Dispose() : fontTitl.Dispose() : brushb.Dispose()
        If Ercheck <> 0 Then bmp.Dispose()
	End Sub
	
    ''' <summary>
    ''' Reformats the current cell of the MIVIRO Lens grid in place. Val turns non-numeric text into
    ''' 0, which is written as 0.000000.
    ''' </summary>
    Public Sub LensDisp()
        Dim Learn As Double
        Dim Xmoji As String
        Dim KK As Short

        KK = My.Forms.MIVIRO.Lens.CurrentCell.ColumnIndex   '(2012.10.30)


        Learn = Val(My.Forms.MIVIRO.Lens.CurrentCell.Value)
        If Learn = 0.0 Then
            Xmoji = VB6.Format(Learn, "0.000000")
        ElseIf (Math.Abs(Learn) >= 0.1 * 1000000.0 Or Math.Abs(Learn) < 0.00001) Then
            Xmoji = VB6.Format(Learn, "0.00000E+00")
        Else
            Xmoji = VB6.Format(Learn, "0.000000")
        End If
        ' The @ placeholders right-align the text: to 16 characters in columns 1 and 3, and to 13
        ' in columns 7 through 7+Nwave. Other columns are left unchanged. For example, 12.500000
        ' gets seven leading spaces in column 1.
        If KK = 1 Or KK = 3 Then
            My.Forms.MIVIRO.Lens.CurrentCell.Value = VB6.Format(Xmoji, "@@@@@@@@@@@@@@@@")
        ElseIf 7 <= KK And KK <= 6 + Nwave Then
            My.Forms.MIVIRO.Lens.CurrentCell.Value = VB6.Format(Xmoji, "@@@@@@@@@@@@@")
        ElseIf KK = 6 + Nwave + 1 Then
            My.Forms.MIVIRO.Lens.CurrentCell.Value = VB6.Format(Xmoji, "@@@@@@@@@@@@@")
        End If

    End Sub

End Module
