' Searches the air gaps of a four-group zoom and draws the result table into Tansaku.Kekka. The
' G1-G2 gap is fixed at ObjGivenV and the back distance at Bt(0)+BfGivenV, and the image must
' still fall in place. Surfaces are split into four ranges and Gauss supplies each block's
' paraxial terms. From these the code finds where the rear group needs its object (FclPos0) and
' where G1+G2 forms its image (Pos12), then solves a quadratic for the G3 conjugates that join the
' two points. Both roots are applied to Th in turn; the one whose G2-G3 gap is nearer the original
' is kept, and the other is shown when ZpOther is not zero. Results go to DataMemory row 0 and
' ThTemp, and Th is then given back its original values.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
	Public Sub ZoomPosTan4A()
		
		'第1群の検索
		'                           ⇑
		'Ｆ → ∞ → 第1-2群間隔 → 物体面
		'
		'                                 ⇓          (Original Data)
		'第1群の検索 → 焦点位置 → 第1-2群間隔 → 物体面  第1面の位置
		'
		
		Dim OrgTh0, OrgThK, OrgThL As Object
		Dim OrgThM, OrgThE, OrgSum As Double
		
		
		' The whole table, or the D<0 message, is drawn into this bitmap, which then becomes the
		' image of Tansaku.Kekka.
		Dim BMP As New System.Drawing.Bitmap(635, 245) ' XY
		Dim Gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BMP)
		
		'上で設定した背景色でクリアする
		Gr.Clear(System.Drawing.Color.White)
		
		Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		
		Dim b As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		
		Dim s As System.Drawing.SizeF = New System.Drawing.SizeF
		Dim ypos2, ypos As Single
		Dim M As String = ""
		' Only the height of this sample text is used: h is the step between drawn rows.
		M = "探索結果" ' 念のため
		s = Gr.MeasureString(M, fnt)
		Dim w As Single = s.Width
		Dim h As Single = s.Height
		
		Dim Fn1, Ed1, Fn2, Ed2, Fn3, Ed3, Fn4, Ed4, kk, i As Short
		Dim PA0, PA1, PA2, PS, Len4 As Double
		Dim BP1, BP3, BN3, Bf2, FclPos0 As Double
		Dim Foc4, Prv4, Pro4, Pos4, PupPos, PupHlfHgt, PupRatio As Double
		Dim KS, Phi, Tr0, Tr2 As Double
		Dim Bf1, Foc1, Prv1, Pro1 As Double
		Dim Foc2, Foc2b, Prv2, Pro2, Gap12 As Double
		Dim Foc12, Bf12, Prv12, Pro12 As Double
		Dim Pos12, PosF, DeltaE As Double
		Dim Foc3, Prv3, Pro3, Gap3, PwrNeg As Double
		Dim Fx1, Fx2, Fx3, Fx4, Fcl, Fcl2, ImgPos, Tmp As Double
		Dim EflV As Object
		Dim BfV, PrvPos, ProPos, PrvPos2, ProPos2, MagV, p3, p4 As Double
		Dim KA, KB, KC, w1, w2, w3, w4 As Object
		Dim ODst, Itop As Double
		Dim ajip, ajip1, ajip2, ajip3, msg As String
		
		' Each range ends on the surface whose thickness is the air gap after that group, so
		' Th(Ed1), Th(Ed2) and Th(Ed3) are the G1-G2, G2-G3 and G3-G4 gaps. G4 runs up to Msurf-1.
		Fn1 = 1 : Ed1 = FcsNbrV : Fn2 = Ed1 + 1 : Ed2 = BariNbrV : Fn3 = Ed2 + 1 : Ed3 = CompeNbrV : Fn4 = Ed3 + 1 : Ed4 = Msurf - 1
		
		' TTL(0) covers surfaces 1 to Msurf-1 and TTL(1) to TTL(4) cover the four groups; the
		' later position sums are built from these totals.
		CalcTTL(TTL(0), 1, Msurf - 1) : CalcTTL(TTL(1), Fn1, Ed1) : CalcTTL(TTL(2), Fn2, Ed2) : CalcTTL(TTL(3), Fn3, Ed3) : CalcTTL(TTL(4), Fn4, Ed4)
		
		
		' These originals are restored on every exit path and fill the bracketed "original" column
		' of the table.
		OrgTh0 = Th(0) : OrgThK = Th(Ed1) : OrgThL = Th(Ed2) : OrgThM = Th(Ed3) : OrgThE = Th(Msurf - 1) '原データ
		' An object distance of 1.0E+08 or more is set to zero for the search, and the display
		' then prints it as infinite.
		If OrgTh0 >= 1.0E+08 Then Th(0) = 0
		OrgSum = OrgThK + OrgThL + OrgThM
		
		If Fn4 <> Ed4 Then
			Call Gauss(Fn4, Ed4, PA0, PA1, PA2, PS)
			If PA2 <> 0# Then
				BP3 = -1 / PA2 : BP1 = (PS - 1) / PA2 : BN3 = (1 - PA0) / PA2
				' FclPos0 is the reciprocal of (1/BP3 - 1/(Bf2-BN3)), minus BP1. For example,
				' BP3=50, Bf2-BN3=100 and BP1=0 give 1/(0.02-0.01) = 100.
				Bf2 = Bt(0) + BfGivenV : FclPos0 = 1 / BP3 - 1 / (Bf2 - BN3) : FclPos0 = 1 / FclPos0 - BP1
			Else
				' When G4 has zero PA2, the object point is taken straight from the required back
				' distance plus the group length Len4.
				Bf2 = Bt(0) + BfGivenV : Call CalcTTLA(Len4, Fn4, Ed4) : FclPos0 = -(Bf2 + Len4) : BP3 = 1.0E+15
			End If
		Else
			' A G4 of a single surface skips Gauss, so PA2 is still 0 when it is tested below.
			Bf2 = Bt(0) + BfGivenV : FclPos0 = -Bf2 : BP3 = 1.0E+15
		End If
		
		If PA2 <> 0# Then
			Foc4 = -1 / PA2 : Prv4 = (PS - 1) / PA2 : Pro4 = (1 - PA0) / PA2 : Pos4 = PS / PA2 : PupPos = -PA0 / PA2
			PupHlfHgt = PupPos
			KS = 1 : Phi = 0 : Phi = 1 / FclPos0 : Tr0 = PA0 * KS + PA1 * Phi : Tr2 = PA2 * KS + PS * Phi : PupHlfHgt = -Tr0 / Tr2
			PupRatio = -(PupHlfHgt - Pro4) / (FclPos0 + Prv4)
		Else
			PupRatio = 1 ' この時は意味をもたない
		End If
		
		Call Gauss(1, Ed1, PA0, PA1, PA2, PS)
		
		If PA2 <> 0# Then
			Bf1 = -PA0 / PA2 : Foc1 = -1 / PA2 : Prv1 = (PS - 1) / PA2 : Pro1 = (1 - PA0) / PA2
		Else
			'この時第1群は無焦点系
			Bf1 = 1.0E+15 : Foc1 = 1.0E+15
		End If
		
		Call Gauss(Fn2, Ed2, PA0, PA1, PA2, PS)
		
		If PA2 <> 0# Then
			Foc2 = -1 / PA2 : Prv2 = (PS - 1) / PA2 : Pro2 = (1 - PA0) / PA2
		Else
			Foc2b = 1.0E+15 : Foc2 = 1.0E+15
		End If
		
		Gap12 = TTL(2) + Pro2 - Prv2
		' The G1-G2 gap is set to the given value before the G1+G2 block is evaluated, so Bf12 and
		' Pos12 belong to the searched state.
		Th(Ed1) = ObjGivenV
		
		Call Gauss(1, Ed2, PA0, PA1, PA2, PS)
		
		If PA2 <> 0# Then
			Foc12 = -1 / PA2 : Bf12 = -PA0 / PA2 : Prv12 = (PS - 1) / PA2 : Pro12 = (1 - PA0) / PA2
		Else
			If Language = "ENG" Then
				msg = "The power of G1-G2 component is zero."
			Else
				msg = "第1、第2群のデータまたは(第1-2群間隔)が不適切です"
				msg = msg & vbCrLf & "　　　　　　(第1－2群のパワーが0）"
			End If
			' On zero G1+G2 power, only Th(0) and Th(Ed1) have changed so far, so only those two
			' are restored before leaving.
			MsgBox(msg, , AppName)
			Th(0) = OrgTh0 : Th(Ed1) = OrgThK
			Gr.Dispose() : fnt.Dispose() : b.Dispose()
			Tansaku.Controls("FcsNbr").Focus() : Exit Sub
		End If
		
		' Pos12 adds the G1 length, the given gap, the G2 length and Bf12, measured from the first
		' surface.
		Pos12 = TTL(1) + ObjGivenV + TTL(2) + Bf12
		' PosF is the point where the rear group needs its object. It is found by stepping back
		' FclPos0 from the start of G4 (TTL(0) - TTL(4)).
		PosF = TTL(0) - TTL(4) - FclPos0 ' 焦点位置
		' DeltaE is the distance G3 must bridge between the G1+G2 image and the point G4 needs.
		DeltaE = PosF - Pos12
		
		Call Gauss(Fn3, Ed3, PA0, PA1, PA2, PS)
		
		If PA2 <> 0# Then
			Foc3 = -1 / PA2 : Prv3 = (PS - 1) / PA2 : Pro3 = (1 - PA0) / PA2
		Else
			Foc3 = 1.0E+15
		End If
		
		Gap3 = TTL(3) + Pro3 - Prv3 '手前のH'とH間隔
		
		' With zero G3 power there is no quadratic to solve. Th is restored and the code falls
		' through to the final Dispose.
		If PA2 = 0# Then
			If Language = "ENG" Then
				msg = "The power of G3 is zero."
			Else
				msg = "第3群のデータが不適切です"
				msg = msg & vbCrLf & "（パワーが0）"
			End If
			MsgBox(msg, , AppName)
			Th(0) = OrgTh0 : Th(Ed1) = OrgThK
			Tansaku.Controls("FcsNbr").Focus()
		Else
			' PwrNeg equals 1/Foc3, so dividing by it multiplies by the G3 focal length.
			PwrNeg = -PA2
			
			' The quadratic is x^2 + B·x + C = 0. Here a = DeltaE - TTL(3), B = Prv3 - a + Pro3
			' and C = Prv3(Pro3 - a) + (a + Prv3 - Pro3)·Foc3. For a thin G3 (Prv3 = Pro3 = 0)
			' this reduces to x(a - x) = a·f.
			PA0 = DeltaE - TTL(3)
			PA1 = Prv3 - PA0 + Pro3 ' 方程式1次Ｂ
			PA2 = -(PA0 + Prv3 - Pro3) / PwrNeg
			PA2 = Prv3 * (Pro3 - PA0) - PA2 ' 方程式の定数項Ｃ
			' Worked example: a=100 and f=20 give x^2 - 100x + 2000 = 0, with D = 10000 - 8000 =
			' 2000 and roots of about 72.36 and 27.64. In the thin case D is negative whenever 0 <
			' a < 4f.
			PS = PA1 * PA1 - 4 * PA2 ' 方程式の判別式
			
			' With no real root, only the message is drawn and shown. Th(0) and Th(Ed1) are the
			' only values changed, so they are put back.
			If PS < 0# Then
				ypos2 = 8 : ypos = 8
				If Language = "ENG" Then
					M = "   ??? Indeterminate(D<0)" & vbCrLf & "   Check the condition."
				Else
					M = "   ??? 解が求められません(D<0)" & vbCrLf & "   探索条件の指定を再検討して下さい"
				End If
				Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				Th(0) = OrgTh0
				Th(Ed1) = OrgThK
				Tansaku.Kekka.Image = CType(BMP, System.Drawing.Image)
			Else
				' Each root is paired with a partner, so that the two sum to a = DeltaE - TTL(3).
				Fx2 = (-PA1 + Math.Sqrt(PS)) / 2 ' 方程式の解１
				Fx1 = DeltaE - TTL(3) - Fx2
				Fx3 = (-PA1 - Math.Sqrt(PS)) / 2 ' 方程式の解２
				Fx4 = DeltaE - TTL(3) - Fx3
				' The root measured from the G1+G2 back focus becomes the G2-G3 gap, and its
				' partner plus FclPos0 becomes the G3-G4 gap.
				Fcl = Bf12 + Fx2
				Fcl2 = Bf12 + Fx3
				Th(Ed1) = ObjGivenV
				Th(Ed2) = Fcl
				ImgPos = Fx1
				Th(Ed3) = ImgPos + FclPos0
				Tmp = 0
				
				' This total leaves out Th(0) and Th(Msurf-1), so it runs from the first to the
				' last surface.
				For kk = 1 To Msurf - 2
					Tmp = Tmp + Th(kk)
				Next
				
				' The whole system is evaluated with the first root's gaps; MagV is only set to 0
				' here and is not computed.
				Call Gauss(1, Msurf - 1, PA0, PA1, PA2, PS)
				
				EflV = -1 / PA2
				BfV = -PA0 / PA2
				PrvPos = (PS - 1) / PA2
				ProPos = (1 - PA0) / PA2
				MagV = 0
				
				' The first root is scored by how far its G2-G3 gap moves from the original.
				p3 = Math.Abs(Fcl - OrgThL)
				' The first root is held provisionally as the alternative shown when ZpOther is
				' not zero.
				KA = Th(Ed1) : KB = Th(Ed2) : KC = Th(Ed3)
				w1 = EflV : w2 = BfV : w3 = MagV : w4 = Tmp
				
				Th(Ed1) = ObjGivenV
				Th(Ed2) = Fcl2
				ImgPos = Fx4
				Th(Ed3) = ImgPos + FclPos0
				Tmp = 0
				
				For kk = 1 To Msurf - 2
					Tmp = Tmp + Th(kk)
				Next
				
				' Th now holds the second root, which stays in place if it wins.
				Call Gauss(1, Msurf - 1, PA0, PA1, PA2, PS)
				
				EflV = -1 / PA2
				BfV = -PA0 / PA2
				PrvPos2 = (PS - 1) / PA2
				ProPos2 = (1 - PA0) / PA2
				MagV = 0
				
				p4 = Math.Abs(Fcl2 - OrgThL)
				' When the two scores tie, the first root is kept.
				If p3 > p4 Then
					' 第2解を採用
				Else
					' The second root becomes the alternative, and Th and the full-system values
					' are recomputed for the first root.
					KA = Th(Ed1) : KB = Th(Ed2) : KC = Th(Ed3)
					w1 = EflV : w2 = BfV : w3 = MagV : w4 = Tmp
					
					Th(Ed1) = ObjGivenV
					Th(Ed2) = Fcl
					ImgPos = Fx1
					Th(Ed3) = ImgPos + FclPos0
					Tmp = 0
					
					For kk = 1 To Msurf - 2
						Tmp = Tmp + Th(kk)
					Next
					
					Call Gauss(1, Msurf - 1, PA0, PA1, PA2, PS)
					
					EflV = -1 / PA2
					BfV = -PA0 / PA2
					PrvPos2 = (PS - 1) / PA2
					ProPos2 = (1 - PA0) / PA2
					MagV = 0
				End If
				
				'ここから表示ルーチン
				
				If ZpOther = 0 Then
					' The rows that follow start one row height below the top margin and advance
					' by h each time.
					ypos2 = 8 : ypos = 8 + h
					If Language = "ENG" Then
						M = "             (Original Data)   Fixed Data"
					Else
						M = "             (     原データ)  探 索 結 果"
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				ElseIf ZpOther <> 0 Then
					ypos2 = 8 : ypos = 8 + h
					If Language = "ENG" Then
						M = "             (Original Data)   Fixed Data  Another Solution"
					Else
						M = "             (     原データ)  探 索 結 果  棄却解の参考表示"
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				End If
				
				'物体距離
				If Th(0) = 0 Or Th(0) >= 1.0E+08 Then
					If Language = "ENG" Then
						ajip = "     Infinite" : ajip1 = "     Infinite"
					Else
						ajip = "       無限遠" : ajip1 = "       無限遠"
					End If
				Else
					' The value is formatted to five decimals and then right-aligned in 13
					' characters by the "@" placeholders, so the columns line up.
					ajip = VB6.Format(Th(0), "0.00000")
					ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
					ajip1 = VB6.Format(OrgTh0, "0.00000")
					ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
				End If
				
				'物体距離
				If ZpOther = 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "  Obj Dist:" & "  (" & ajip1 & ")" & ajip
					Else
						M = "  物点距離:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				ElseIf ZpOther <> 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						' The object distance is not searched, so the found value is also printed
						' in the alternative column.
						M = "  Obj Dist:" & "  (" & ajip1 & ")" & ajip & ajip
					Else
						M = "  物点距離:" & "  (" & ajip1 & ")" & ajip & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				End If
				
				' The G1-G2 gap row is drawn only when Gunsu is 4.
				If Gunsu = 4 Then
					'B群その１　Th(K)
					ajip2 = VB6.Format(Ed1, "#0")
					ajip2 = VB6.Format(ajip2, "@@")
					ajip = VB6.Format(Th(Ed1), "0.00000")
					ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
					ajip1 = VB6.Format(OrgThK, "0.00000")
					ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
					'
					If ZpOther = 0 Then
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip
						Else
							M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					Else
						If ZpOther <> 0 Then
							ajip3 = VB6.Format(KA, "0.00000")
							ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
							ypos2 = 8 : ypos = ypos + h
							If Language = "ENG" Then
								M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip & ajip3
							Else
								M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip & ajip3
							End If
							Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
						End If
					End If
				End If
				
				'B群その２　Th(L)
				
				ajip2 = VB6.Format(Ed2, "0")
				ajip2 = VB6.Format(ajip2, "@@")
				ajip = VB6.Format(Th(Ed2), "0.00000")
				ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
				ajip1 = VB6.Format(OrgThL, "0.00000")
				ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
				
				If ZpOther = 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip
					Else
						M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				Else
					If ZpOther <> 0 Then
						' KB holds the G2-G3 gap of the rejected root.
						ajip3 = VB6.Format(KB, "0.00000")
						ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip & ajip3
						Else
							M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip & ajip3
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					End If
				End If
				
				'中間群データ
				If Gunsu = 4 Then
					
					ajip2 = VB6.Format(Ed3, "0")
					ajip2 = VB6.Format(ajip2, "@@")
					' The G3-G4 row, like the G1-G2 row, is drawn only when Gunsu is 4.
					ajip = VB6.Format(Th(Ed3), "0.00000")
					ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
					ajip1 = VB6.Format(OrgThM, "0.00000")
					ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
					
					If ZpOther = 0 Then
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip
						Else
							M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					Else
						If ZpOther <> 0 Then
							ajip3 = VB6.Format(KC, "0.00000")
							ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
							ypos2 = 8 : ypos = ypos + h
							If Language = "ENG" Then
								M = "  Th(" & ajip2 & ")" & "  :" & "  (" & ajip1 & ")" & ajip & ajip3
							Else
								M = "    第" & ajip2 & "面:" & "  (" & ajip1 & ")" & ajip & ajip3
							End If
							Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
						End If
					End If
					
				End If
				
				'全長
				
				Tmp = 0
				
				' Th still holds the chosen root, so this sum repeats the chosen total for
				' display.
				For kk = 1 To Msurf - 2
					Tmp = Tmp + Th(kk)
				Next
				
				
				ajip = VB6.Format(Tmp, "0.00000")
				ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
				ajip1 = VB6.Format(TTL(0), "0.00000")
				ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
				If ZpOther = 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "  Total Th:" & "  (" & ajip1 & ")" & ajip
					Else
						M = "    全  厚:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				Else
					If ZpOther <> 0 Then
						' w4 is the total of the rejected root.
						ajip3 = VB6.Format(w4, "0.00000")
						ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "  Total Th:" & "  (" & ajip1 & ")" & ajip & ajip3
						Else
							M = "    全  厚:" & "  (" & ajip1 & ")" & ajip & ajip3
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					End If
				End If
				
				'像点距離
				ajip2 = VB6.Format(Msurf - 1, "#0")
				ajip2 = VB6.Format(ajip2, "@@")
				' BfV is the image distance of the chosen root and is compared with the original
				' Bt(0).
				ajip = VB6.Format(BfV, "0.00000")
				ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
				ajip1 = VB6.Format(Bt(0), "0.00000")
				ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
				
				If ZpOther = 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "Image Dist:" & "  (" & ajip1 & ")" & ajip
					Else
						M = "  像点距離:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				Else
					If ZpOther <> 0 Then
						ajip3 = VB6.Format(w2, "0.00000")
						ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "Image Dist:" & "  (" & ajip1 & ")" & ajip & ajip3
						Else
							M = "  像点距離:" & "  (" & ajip1 & ")" & ajip & ajip3
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					End If
				End If
				
				'焦点距離
				ajip = VB6.Format(EflV, "0.00000")
				ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
				ajip1 = VB6.Format(Efl(0), "0.00000")
				ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
				
				If ZpOther = 0 Then
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "    E.F.L.:" & "  (" & ajip1 & ")" & ajip
					Else
						M = "  焦点距離:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				Else
					If ZpOther <> 0 Then
						ajip3 = VB6.Format(w1, "0.00000")
						ajip3 = VB6.Format(ajip3, "@@@@@@@@@@@@@")
						ypos2 = 8 : ypos = ypos + h
						If Language = "ENG" Then
							M = "    E.F.L.:" & "  (" & ajip1 & ")" & ajip & ajip3
						Else
							M = "  焦点距離:" & "  (" & ajip1 & ")" & ajip & ajip3
						End If
						Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					End If
				End If
				
				'物像間距離
				If Th(0) <> 0 Then
					' The object-to-image distance adds the object distance, the system length and
					' the back distance; it is compared with the same sum built from the original
					' data.
					ODst = Tmp + Th(0) + BfV
					ajip = VB6.Format(ODst, "0.00000")
					ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
					
					Itop = TTL(0) + OrgTh0 + Bt(0)
					ajip1 = VB6.Format(Itop, "0.00000")
					ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "  O-I Dist:" & "  (" & ajip1 & ")" & ajip
					Else
						M = "物像間距離:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
					
					'横倍率等の表示ルーチン
					ajip = VB6.Format(MagV, "0.00000")
					ajip = VB6.Format(ajip, "@@@@@@@@@@@@@")
					ajip1 = VB6.Format(BETA(0), "0.00000")
					ajip1 = VB6.Format(ajip1, "@@@@@@@@@@@@@")
					ypos2 = 8 : ypos = ypos + h
					If Language = "ENG" Then
						M = "    Mag   :" & "  (" & ajip1 & ")" & ajip
					Else
						M = "近軸横倍率:" & "  (" & ajip1 & ")" & ajip
					End If
					Gr.DrawString(M, fnt, System.Drawing.Brushes.Black, ypos2, ypos)
				End If
				
				' DataMemory row 0 stores, in order: object distance, the three gap surface
				' numbers, the three searched gaps, the total, the back distance, the focal length
				' and the magnification.
				DataMemory(0, 1) = Th(0)
				' A zero object distance is stored as 1.0E+15, both in DataMemory and in Th(0)
				' before the copy into ThTemp.
				If Th(0) = 0 Then Th(0) = 1.0E+15 : DataMemory(0, 1) = 1.0E+15
				DataMemory(0, 2) = Ed1 : DataMemory(0, 3) = Ed2 : DataMemory(0, 4) = Ed3
				DataMemory(0, 5) = Th(Ed1) : DataMemory(0, 6) = Th(Ed2) : DataMemory(0, 7) = Th(Ed3)
				DataMemory(0, 8) = Tmp : DataMemory(0, 9) = BfV : DataMemory(0, 10) = EflV : DataMemory(0, 11) = MagV
				' ThTemp receives the searched thicknesses, Th(0) to Th(Msurf) inclusive, before
				' Th gets its originals back.
				For i = 0 To Msurf : ThTemp(i) = Th(i) : Next
				Th(0) = OrgTh0
				Th(Ed1) = OrgThK
				Th(Ed2) = OrgThL
				Th(Ed3) = OrgThM
				Th(Msurf - 1) = OrgThE
				
				Tansaku.Kekka.Image = CType(BMP, System.Drawing.Image)
			End If
		End If
		' This runs after both the D<0 branch and the zero-G3 branch; only the zero-G1+G2 exit
		' disposes on its own.
		Gr.Dispose() : fnt.Dispose() : b.Dispose()
	End Sub
End Module
