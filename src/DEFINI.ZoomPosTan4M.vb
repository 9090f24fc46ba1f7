' Solves the three group spacings of a four-group lens for a requested spacing ObjGivenTemp after
' the first group, and shows the result as a table. It first takes the end surface of each group
' from FcsNbrV, BariNbrV and CompeNbrV. It then uses the Gauss coefficients of each surface range
' to work out the distance Dist1 in front of the last group from the target image distance. A
' quadratic gives the group-3 spacing, which yields two candidate solutions, and the code keeps
' the one whose Th(J1) changes least. Along the way it temporarily overwrites the shared Th array,
' and every exit puts the saved entries back. Results go to a bitmap in Tansaku.Kekka, to
' DataMemory row 0 and to ThTemp.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module DEFINI

	''' <summary>
	''' CalcError is set to 0, and only a negative discriminant changes it, to -999. The zero-power
	''' exits show a message box but leave CalcError at 0, so callers cannot tell them apart from
	''' success by this value alone.
	''' </summary>
	Public Sub ZoomPosTan4M(ByRef ObjGivenTemp As Object, ByRef CalcError As Object)

		Dim I, I1, I2, J, J1, J2, K, K1, K2 As Short
		Dim Wi As Short
		Dim G1Pa, G1Pb, G1Pc, G1Pd As Double
		Dim Ea1, Ea2, Ea4, Ea6 As Double
		Dim Eb2, Eb3, Eb4 As Double
		Dim G2Eb1, G2Eb2, G2Eb4 As Double
		Dim G3Eb1, G3Eb2, G3Eb4 As Double
		Dim EfcA, ErcA, ErpA, ErppA As Double
		Dim EfcB, ErcB, ErpB As Double
		Dim EfcC, ErcC, ErpC, ErppC As Double
		Dim ZzA, ZzB As Double
		Dim Dum1, Dum2, Dum3, Dum4 As Double
		Dim Dist1, Buff1, CalTemp, CalTemp3 As Double
		Dim Ap, Bp, Cp, A13 As Double
		Dim ZpAns1, ZpAns2, JB, JB1, JB2 As Double
		Dim ImgTemp1, ImgTemp2, ObjTemp As Double
		Dim BpT, BpB As Double
		Dim CalSum, Wi1, Wi2 As Double
		Dim Bm4, BmF1, BB2, BB4, BB2B, BB4B As Double
		Dim ObjBFW, OIDist, TSizeY As Double
		Dim ObjTempB, ObjTempS, ObjTempT As Object
		Dim BraxF1 As Object
		Dim ObjTempBB, ObjTempSS, BpS, Buff2S, Buff1S, BmS, CalSum2 As Object
		Dim Ss, Sd, Sb, Sfi, MsgOrg As String
		' The result table is drawn on this 635×245 bitmap. Each row sits at y = 8 + MyHeight·n,
		' where MyHeight is the height of a measured sample string.
		Dim KekkaBImage As System.Drawing.Bitmap = New System.Drawing.Bitmap(635, 245) ''22.09.2018
		Dim KekkaBImageFcs As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(KekkaBImage)
		KekkaBImageFcs.Clear(System.Drawing.Color.White)
		Dim MyFont As New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular) ''22.09.2018
		Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		Dim MySize As New System.Drawing.SizeF
		Dim ax, ay As Single
		Dim MyString As String = ""

		MyString = "探索結果"
		MySize = KekkaBImageFcs.MeasureString(MyString, MyFont)
		Dim MyWidth As Single = MySize.Width
		Dim MyHeight As Single = MySize.Height

		CalcError = 0

		' Group ranges: group 1 is 1..I1, group 2 is I2..J1, group 3 is J..K1 and group 4 is
		' K2..Msurf-1. TTL(0) covers the whole range and TTL(1..4) cover one group each.
		I = 1
		I1 = FcsNbrV
		I2 = I1 + 1
		J1 = BariNbrV
		J = J1 + 1
		K1 = CompeNbrV
		K2 = K1 + 1
		J2 = Msurf - 1
		Call CalcTTL(TTL(0), 1, Msurf - 1)
		Call CalcTTL(TTL(1), I, I1)
		Call CalcTTL(TTL(2), I2, J1)
		Call CalcTTL(TTL(3), J, K1)
		Call CalcTTL(TTL(4), K2, J2)

		' These five spacings are saved so that Th can be rebuilt before every exit. The displayed
		' "(previous)" column also reads them.
		ObjTempB = Th(0)
		ObjTempS = Th(I1)
		ObjTempT = Th(J1)
		BpT = Th(K1)
		BpB = Th(Msurf - 1)
		' An object distance of 1e8 or more is stored as 0 while the work is done. The display
		' treats 0 as infinite, and the end of the method turns 0 into 1e15.
		If ObjTempB >= 100000000.0# Then Th(0) = 0.0#
		ObjTemp = ObjTempS + ObjTempT + BpT
		If K2 <> J2 Then
			Call Gauss(K2, J2, G1Pa, G1Pb, G1Pc, G1Pd)
			If G1Pc <> 0.0# Then
				Ea1 = -1.0# / G1Pc
				Ea2 = (G1Pd - 1.0#) / G1Pc
				Ea4 = (1.0# - G1Pa) / G1Pc
				' Buff1 is the target image distance. Dist1 converts it through group 4's
				' coefficients. Example with c = -0.01 and a = d = 1: Ea1 = 100 and Ea2 = Ea4 = 0.
				' With Buff1 = 200, Dist1 = 1/100 − 1/200 = 0.005, which inverts to 200.
				Buff1 = Bt(0) + BfGivenV
				Dist1 = 1.0# / Ea1 - 1.0# / (Buff1 - Ea4)
				Dist1 = 1.0# / Dist1 - Ea2
			Else '12.09.08
				Buff1 = Bt(0) + BfGivenV
				' Group 4 has no power here, so Dist1 becomes the image distance plus the length
				' from CalcTTLA, with its sign flipped.
				Call CalcTTLA(Ea6, K2, J2)
				Dist1 = -(Buff1 + Ea6)
				Ea1 = 1.0E+15
			End If
		Else
			' Group 4 is a single surface, so Dist1 is just the negated target image distance.
			' G1Pc has not been set on this path, so the next block takes its Else branch.
			Buff1 = Bt(0) + BfGivenV
			Dist1 = -Buff1
			Ea1 = 1.0E+15
		End If


		If G1Pc <> 0.0# Then
			Eb3 = -1.0# / G1Pc
			Eb2 = (G1Pd - 1.0#) / G1Pc
			Eb4 = (1.0# - G1Pa) / G1Pc
			ErcB = G1Pd / G1Pc
			EfcB = -G1Pa / G1Pc
			ErpB = EfcB
			Dum1 = 1.0#
			Dum2 = 0.0#
			Dum2 = 1.0# / Dist1
			Dum3 = G1Pa * Dum1 + G1Pb * Dum2
			Dum4 = G1Pc * Dum1 + G1Pd * Dum2
			ErpB = -Dum3 / Dum4
			ZzB = -(ErpB - Eb4) / (Dist1 + Eb2)
		Else '12.09.13
			ZzB = 1.0#
		End If

		' These separate group-1 and group-2 coefficients are taken before the given spacing is
		' written into Th.
		Call Gauss(1, I1, G1Pa, G1Pb, G1Pc, G1Pd)
		If G1Pc <> 0.0# Then
			EfcA = -G1Pa / G1Pc
			ErcA = -1.0# / G1Pc
			ErpA = (G1Pd - 1.0#) / G1Pc
			ErppA = (1.0# - G1Pa) / G1Pc
		Else
			EfcA = 1.0E+15
			ErcA = 1.0E+15
		End If
		Call Gauss(I2, J1, G1Pa, G1Pb, G1Pc, G1Pd)
		If G1Pc <> 0.0# Then
			G2Eb2 = -1.0# / G1Pc
			G2Eb1 = (G1Pd - 1.0#) / G1Pc
			G2Eb4 = (1.0# - G1Pa) / G1Pc
		Else
			ZzA = 1.0E+15
			G2Eb2 = 1.0E+15
		End If
		CalTemp = TTL(2) + G2Eb4 - G2Eb1

		' The requested spacing goes into Th before the combined group 1–2 coefficients are taken.
		' Every later exit restores ObjTempS.
		Th(I1) = ObjGivenTemp
		Call Gauss(1, J1, G1Pa, G1Pb, G1Pc, G1Pd)

		If G1Pc <> 0.0# Then
			ErcC = -1.0# / G1Pc
			EfcC = -G1Pa / G1Pc
			ErpC = (G1Pd - 1.0#) / G1Pc
			ErppC = (1.0# - G1Pa) / G1Pc
		Else
			' The combined first two groups have no power, so no solution is possible. Th is
			' restored and focus moves to FcsNbr.
			If Language = "ENG" Then ''16.04.21 Cut 15.06.30
				MsgOrg = "The power of G1-G2 component is zero."
			Else
				MsgOrg = "第1、第2群のデータまたは(第1-2群間隔)が不適切です" ''15.06.30 15.07.01
				MsgOrg = MsgOrg & vbCrLf & "　　　　　　(第1－2群のパワーが0）"
			End If
			MsgBox(MsgOrg, , AppName)
			Th(0) = ObjTempB
			Th(I1) = ObjTempS
			KekkaBImageFcs.Dispose() : MyFont.Dispose() : MyBrush.Dispose()
			Tansaku.Controls("FcsNbr").Focus() '' 14.09.03
			Exit Sub
		End If


		' Ap and Bp are the two ends of the free length that group 3 can move within. Cp is the
		' length left between them.
		Ap = TTL(1) + ObjGivenTemp + TTL(2) + EfcC
		Bp = TTL(0) - TTL(4) - Dist1
		Cp = Bp - Ap
		Call Gauss(J, K1, G1Pa, G1Pb, G1Pc, G1Pd)
		If G1Pc <> 0.0# Then
			G3Eb1 = -1.0# / G1Pc
			G3Eb2 = (G1Pd - 1.0#) / G1Pc
			G3Eb4 = (1.0# - G1Pa) / G1Pc
		Else
			G3Eb1 = 1.0E+15
		End If
		CalTemp3 = TTL(3) + G3Eb4 - G3Eb2
		If G1Pc = 0.0# Then
			If Language = "ENG" Then ''16.04.21 Cut
				MsgOrg = "The power of G3 component is zero."
			Else
				MsgOrg = "第3群のデータが不適切です"
				MsgOrg = MsgOrg & vbCrLf & "（パワーが0）"
			End If
			MsgBox(MsgOrg, , AppName)
			Th(0) = ObjTempB
			Th(I1) = ObjTempS
			KekkaBImageFcs.Dispose() : MyFont.Dispose() : MyBrush.Dispose()
			Tansaku.Controls("FcsNbr").Focus()
			Exit Sub
		Else
			' A13 is group 3's power (−c). The next lines build the monic quadratic z² + b·z + c =
			' 0 in the group-3 offset, where b is in G1Pb and the constant is in G1Pc.
			A13 = -G1Pc
			G1Pa = Cp - TTL(3)
			G1Pb = G3Eb2 - G1Pa + G3Eb4
			G1Pc = -(G1Pa + G3Eb2 - G3Eb4) / A13
			G1Pc = G3Eb2 * (G3Eb4 - G1Pa) - G1Pc
			G1Pd = G1Pb * G1Pb - 4.0# * G1Pc
			' With no real root, the message is drawn on the bitmap instead of a message box.
			' CalcError becomes -999 and Th is restored.
			If G1Pd < 0.0# Then
				ax = 8 ''22.09.2018
				ay = 8 + MyHeight
				If Language = "ENG" Then ''16.04.21
					MyString = "   ??? Indeterminate(D<0)" & vbCrLf & _
						 "   Check the condition."
				Else
					MyString = "   ??? 解が求められません(D<0)" & vbCrLf & _
						 "   探索条件の指定を再検討して下さい"
				End If
				KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)
				Th(0) = ObjTempB
				Th(I1) = ObjTempS
				CalcError = -999
				Tansaku.Kekka.Image = KekkaBImage
				KekkaBImageFcs.Dispose() : MyFont.Dispose() : MyBrush.Dispose()
				Exit Sub
			End If
			' Worked example: b = −10 and c = 16 give D = 36, so the roots are (10 ± 6)/2 = 8 and
			' 2. Each root z gives Th(J1) = EfcC + z and Th(K1) = Cp − TTL(3) − z + Dist1.
			ZpAns1 = (-G1Pb + Math.Sqrt(G1Pd)) / 2.0#
			JB1 = Cp - TTL(3) - ZpAns1
			ZpAns2 = (-G1Pb - Math.Sqrt(G1Pd)) / 2.0#
			JB2 = Cp - TTL(3) - ZpAns2
			ImgTemp1 = EfcC + ZpAns1
			ImgTemp2 = EfcC + ZpAns2
			Th(I1) = ObjGivenTemp
			Th(J1) = ImgTemp1
			JB = JB1
			Th(K1) = JB + Dist1
			CalSum = 0.0#
			' CalSum adds up spacings 1..Msurf-2 for the current candidate. It is later compared
			' with TTL(0) as the total thickness.
			For K = 1 To Msurf - 2
				CalSum = CalSum + Th(K)
			Next K

			' The whole-system coefficients give the displayed values. The table labels −1/c as
			' E.F.L. and −a/c as the image distance.
			Call Gauss(1, Msurf - 1, G1Pa, G1Pb, G1Pc, G1Pd)
			BraxF1 = -1.0# / G1Pc
			Bm4 = -G1Pa / G1Pc
			BB2 = (G1Pd - 1.0#) / G1Pc
			BB4 = (1.0# - G1Pa) / G1Pc
			BmF1 = 0.0#
			' Wi1 and Wi2 measure how far each candidate moves Th(J1) away from its original value
			' ObjTempT.
			Wi1 = Math.Abs(ImgTemp1 - ObjTempT)
			' The candidate-1 values are copied into the *S variables. These hold the alternative
			' solution shown when ZpOther is nonzero.
			ObjTempBB = Th(I1)
			ObjTempSS = Th(J1)
			BpS = Th(K1)
			Buff2S = BraxF1
			Buff1S = Bm4
			BmS = BmF1
			CalSum2 = CalSum
			Th(I1) = ObjGivenTemp
			Th(J1) = ImgTemp2
			JB = JB2
			Th(K1) = JB + Dist1
			CalSum = 0.0#
			For K = 1 To Msurf - 2
				CalSum = CalSum + Th(K)
			Next K
			Call Gauss(1, Msurf - 1, G1Pa, G1Pb, G1Pc, G1Pd)
			BraxF1 = -1.0# / G1Pc
			Bm4 = -G1Pa / G1Pc
			BB2B = (G1Pd - 1.0#) / G1Pc
			BB4B = (1.0# - G1Pa) / G1Pc
			BmF1 = 0.0#
			Wi2 = Math.Abs(ImgTemp2 - ObjTempT)
			' The candidate with the smaller Th(J1) change stays active, and a tie keeps candidate
			' 1. For example, with an original of 10 and roots giving 12 and 5, Wi1 = 2 and Wi2 =
			' 5, so candidate 1 stays. When Wi1 > Wi2, candidate 2 is already in Th and candidate
			' 1 is in *S.
			If Wi1 > Wi2 Then ''12.06.08
				GoTo SetPara
			Else
				' Here candidate 2 becomes the alternative, and candidate 1 is rebuilt in Th and
				' recomputed so that the active variables match it.
				ObjTempBB = Th(I1)
				ObjTempSS = Th(J1)
				BpS = Th(K1)
				Buff2S = BraxF1
				Buff1S = Bm4
				BmS = BmF1
				CalSum2 = CalSum
				Th(I1) = ObjGivenTemp
				Th(J1) = ImgTemp1
				JB = JB1
				Th(K1) = JB + Dist1
				CalSum = 0.0#
				For K = 1 To Msurf - 2
					CalSum = CalSum + Th(K)
				Next K
				Call Gauss(1, Msurf - 1, G1Pa, G1Pb, G1Pc, G1Pd)
				BraxF1 = -1.0# / G1Pc
				Bm4 = -G1Pa / G1Pc
				BB2B = (G1Pd - 1.0#) / G1Pc
				BB4B = (1.0# - G1Pa) / G1Pc
				BmF1 = 0.0#
			End If
		End If
SetPara:
		ax = 8 ''22.09.2018
		ay = 8 + MyHeight
		' With ZpOther nonzero, an extra column shows the candidate that was not chosen.
		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21
				MyString = "             (Previous Step)   Fixed Data"
			Else
				MyString = "             ( 直前ステップ)  探 索 結 果"
			End If
			KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)
		ElseIf ZpOther <> 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "             (Previous Step)   Fixed Data  Another Solution"
			Else
				MyString = "             ( 直前ステップ)  探 索 結 果  棄却解の参考表示"
			End If
			KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)
		End If

		ax = 8 ''22.09.2018
		ay = 8 + MyHeight * 2
		' This is true both for an object originally at 1e8 or more and for a real object distance
		' of 0.
		If Th(0) = 0.0# Or Th(0) >= 100000000.0# Then ''Infinity
			If Language = "ENG" Then ''16.04.21
				Ss = "     Infinite"
				Sd = "     Infinite"
			Else
				Ss = "       無限遠"
				Sd = "       無限遠" '21.05.17
			End If
		Else
			Ss = VB6.Format(Th(0), "0.00000")
			Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
			Sd = VB6.Format(ObjTempB, "0.00000")
			Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
		End If

		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  Obj Dist:  (" & Sd & ")" & Ss
			Else
				MyString = "  物点距離:  (" & Sd & ")" & Ss
			End If
		ElseIf ZpOther <> 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				' The object distance is the same in both candidates, so Ss appears twice.
				MyString = "  Obj Dist:  (" & Sd & ")" & Ss & Ss
			Else
				MyString = "  物点距離:  (" & Sd & ")" & Ss & Ss
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		' Rows 3 and 5 are drawn only when Gunsu = 4. Otherwise the DrawString after the block
		' repeats the text of the previous row at the same position.
		If Gunsu = 4 Then
			ax = 8 ''22.09.2018
			ay = 8 + MyHeight * 3
			Sfi = VB6.Format(I1, "#0")
			Sfi = VB6.Format(Sfi, "@@")
			Ss = VB6.Format(Th(I1), "0.00000")
			Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
			Sd = VB6.Format(ObjTempS, "0.00000")
			Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
			If ZpOther = 0 Then
				If Language = "ENG" Then ''16.04.21 Cut
					MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss
				Else
					MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss
				End If
			ElseIf ZpOther <> 0 Then
				Sb = VB6.Format(ObjTempBB, "0.00000")
				Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
				If Language = "ENG" Then ''16.04.21 Cut
					MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss & Sb
				Else
					MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss & Sb
				End If
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		ax = 8 ''22.09.2018
		ay = 8 + MyHeight * 4

		Sfi = VB6.Format(J1, "0")
		Sfi = VB6.Format(Sfi, "@@")
		Ss = VB6.Format(Th(J1), "0.00000")
		Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
		Sd = VB6.Format(ObjTempT, "0.00000")
		Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss
			Else
				MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss
			End If
		ElseIf ZpOther <> 0 Then
			Sb = VB6.Format(ObjTempSS, "0.00000")
			Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss & Sb
			Else
				MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss & Sb
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		If Gunsu = 4 Then
			ax = 8 ''22.09.2018
			ay = 8 + MyHeight * 5
			Sfi = VB6.Format(K1, "0")
			Sfi = VB6.Format(Sfi, "@@")
			Ss = VB6.Format(Th(K1), "0.00000")
			Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
			Sd = VB6.Format(BpT, "0.00000")
			Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
			If ZpOther = 0 Then
				If Language = "ENG" Then ''16.04.21 Cut
					MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss
				Else
					MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss
				End If
			ElseIf ZpOther <> 0 Then
				Sb = VB6.Format(BpS, "0.00000")
				Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
				If Language = "ENG" Then ''16.04.21 Cut
					MyString = "  Th(" & Sfi & ")  :  (" & Sd & ")" & Ss & Sb
				Else
					MyString = "    第" & Sfi & "面:  (" & Sd & ")" & Ss & Sb
				End If
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		' The sum is recomputed from Th as it stands, so the total-thickness row matches whichever
		' candidate was kept.
		CalSum = 0.0#
		For K = 1 To Msurf - 2
			CalSum = CalSum + Th(K)
		Next K
		ax = 8 ''22.09.2018
		ay = 8 + MyHeight * 6
		Ss = VB6.Format(CalSum, "0.00000")
		Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
		Sd = VB6.Format(TTL(0), "0.00000")
		Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  Total Th:  (" & Sd & ")" & Ss
			Else
				MyString = "    全  厚:  (" & Sd & ")" & Ss
			End If
		ElseIf ZpOther <> 0 Then
			Sb = VB6.Format(CalSum2, "0.00000")
			Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  Total Th:  (" & Sd & ")" & Ss & Sb
			Else
				MyString = "    全  厚:  (" & Sd & ")" & Ss & Sb
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)
		ax = 8 ''22.09.2018
		ay = 8 + MyHeight * 7

		Sfi = VB6.Format(Msurf - 1, "#0")
		Sfi = VB6.Format(Sfi, "@@")
		Ss = VB6.Format(Bm4, "0.00000")
		Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
		Sd = VB6.Format(Bt(0), "0.00000")
		Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "Image Dist:  (" & Sd & ")" & Ss
			Else
				MyString = "  像点距離:  (" & Sd & ")" & Ss
			End If
		ElseIf ZpOther <> 0 Then
			Sb = VB6.Format(Buff1S, "0.00000")
			Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "Image Dist:  (" & Sd & ")" & Ss & Sb
			Else
				MyString = "  像点距離:  (" & Sd & ")" & Ss & Sb
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		ax = 8 ''22.09.2018
		ay = 8 + MyHeight * 8
		Ss = VB6.Format(BraxF1, "0.00000")
		Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
		Sd = VB6.Format(Efl(0), "0.00000")
		Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
		If ZpOther = 0 Then
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "    E.F.L.:  (" & Sd & ")" & Ss
			Else
				MyString = "  焦点距離:  (" & Sd & ")" & Ss
			End If
		ElseIf ZpOther <> 0 Then
			Sb = VB6.Format(Buff2S, "0.00000")
			Sb = VB6.Format(Sb, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "    E.F.L.:  (" & Sd & ")" & Ss & Sb
			Else
				MyString = "  焦点距離:  (" & Sd & ")" & Ss & Sb
			End If
		End If
		KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

		If Th(0) <> 0.0# Then
			ax = 8 ''22.09.2018
			ay = 8 + MyHeight * 9
			' Object-to-image distance in the result: the thickness sum plus the object distance
			' plus the computed image distance Bm4. The parenthesised value is built the same way
			' from TTL(0), ObjTempB and Bt(0).
			ObjBFW = CalSum + Th(0) + Bm4
			Ss = VB6.Format(ObjBFW, "0.00000")
			Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
			OIDist = TTL(0) + ObjTempB + Bt(0)
			Sd = VB6.Format(OIDist, "0.00000")
			Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "  O-I Dist:  (" & Sd & ")" & Ss
			Else
				MyString = "物像間距離:  (" & Sd & ")" & Ss
			End If
			KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)

			ax = 8 ''22.09.2018
			ay = 8 + MyHeight * 10
			Ss = VB6.Format(BmF1, "0.00000")
			Ss = VB6.Format(Ss, "@@@@@@@@@@@@@")
			Sd = VB6.Format(BETA(0), "0.00000")
			Sd = VB6.Format(Sd, "@@@@@@@@@@@@@")
			If Language = "ENG" Then ''16.04.21 Cut
				MyString = "    Mag   :  (" & Sd & ")" & Ss
			Else
				MyString = "近軸横倍率:  (" & Sd & ")" & Ss
			End If
			KekkaBImageFcs.DrawString(MyString, MyFont, System.Drawing.Brushes.Black, ax, ay)
		End If
		' DataMemory row 0 records the chosen solution. Column 1 holds the object distance,
		' columns 2–4 the group end surfaces, 5–7 the solved spacings, and 8–11 the thickness sum,
		' image distance, E.F.L. and BmF1.
		DataMemory(0, 1) = Th(0)
		' A zero object distance is stored as 1e15, the same value the Gauss error branches use
		' for an infinite quantity.
		If Th(0) = 0.0# Then
			Th(0) = 1.0E+15
			DataMemory(0, 1) = 1.0E+15
		End If
		DataMemory(0, 2) = I1
		DataMemory(0, 3) = J1
		DataMemory(0, 4) = K1
		DataMemory(0, 5) = Th(I1)
		DataMemory(0, 6) = Th(J1)
		DataMemory(0, 7) = Th(K1)
		DataMemory(0, 8) = CalSum
		DataMemory(0, 9) = Bm4
		DataMemory(0, 10) = BraxF1
		DataMemory(0, 11) = BmF1
		' ThTemp keeps the solved spacings, including the object distance after the 1e15
		' substitution, before Th is returned to its entry values.
		For Wi = 0 To Msurf '19.08.17
			ThTemp(Wi) = Th(Wi)
		Next
		' This restores the five saved entries, so callers see Th unchanged. The solution survives
		' only in ThTemp and DataMemory.
		Th(0) = ObjTempB : Th(I1) = ObjTempS : Th(J1) = ObjTempT
		Th(K1) = BpT : Th(Msurf - 1) = BpB

		' The bitmap is handed to the Kekka control and left undisposed. Only the Graphics object,
		' font and brush are released here.
		Tansaku.Kekka.Image = KekkaBImage ''22.02.27
		KekkaBImageFcs.Dispose() : MyFont.Dispose() : MyBrush.Dispose()

		Exit Sub ''22.02.27
	End Sub
End Module
