' Traces a grid of rays across the pupil for one object point to fill the shared spot-diagram
' arrays, and runs the optimiser-based spot calculation for a single field. SPDwideCheck and
' SPDAplanaCheck follow the same path. Each picks a pupil radius SYB and steps a square grid over
' it. It keeps the points inside the circle, vignetting-checks and traces each one, then records
' the result at row WA of SpdMemory and PupilMemory. Both finish by setting the ray counts, pupil
' position, shift and radius. SPDwideCheck alone adds the ray-aiming path through RayStop or
' RayStopEP. SingleSpotGeneration sizes Kofm and Dsgn, sets DiffLimit(1) and calls OptimSPDFunc2
' for each field.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.io
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	' Kofm holds the spot size per field from OptimSPDFunc2; both are sized in SingleSpotGeneration.
	Dim Kofm(), Dsgn() As Double
	Private Sub SPDwideCheck(ByRef NoTransFlag As Short)
		NoTransFlag = 0
		Dim SS, SM, XX, YY, YYC, ZZ, XO, YO, ZO, temp, SYW1, r11 As Double
		Dim I, J, Nx, Ny, IYA, IYAmax As Short
		Dim IQ As Short
		Dim IRR As Short
		Dim NXY As Short
		Dim IPATH, WA As Short
		RayInterFace = 0
		Dim NpupilSave As Integer
		' All grid sizes below use NpupilDev, so it is switched to the spot sampling count
		' NpupilSPD. NpupilDevH is half of it for the one-sided column loop; CInt rounds half to
		' even, so 21 gives 10.
		NpupilSave = NpupilDev
		NpupilDev = NpupilSPD
		Dim NpupilDevH As Integer
		NpupilDevH = CInt(NpupilDev / 2)
		RoutG.Text = "スポットダイアグラム"
		Cursor.Current = Cursors.WaitCursor
		XO = RayObjYV * SCY0
		YO = RayObjXV * SCY0
		ZO = RayObjZV * SCY0
		'２．２。２追加　２行
		If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
			XO = TempObjHtRate * SCY0
			YO = 0 * SCY0
			ZO = 0 * SCY0
		End If
		Nstop = ASTOP
		Dim IREFL As Short
		Dim NMinimum As Short
		IREFL = SPDwaveNbr
		IPATH = 0
		Dim NTRAN As Short
		Dim NTR As Short
		NTRAN = 1
		WA = 0
		INDEXofVIGSET = 0
		Dim SYR, DY, DXREF, DX, SYB, XR, XB As Double
		Dim YcosL, YcosU, XcosL, XcosU As Double
		Dim IR, IRE As Short
		Dim ITR As Short
		Dim PXE, PYE, SXR, CY, WX, SXB, SF As Double
		Dim RR As Short
		Dim I2 As Short

		' INDEXofVIGSET picks which of the five vignetting-set fields matches the current object
		' height. It stays 0 for an on-axis object or when nothing matches. SingleSpotGeneration
		' sets SPDcallFlag to 1, so the search is then done only when VigEval is 1.
		If SPDcallFlag = 0 Or VigEval = 1 Then
			For I2 = 1 To 5
				If Not RayObjYV = 0 And VigObjV(I2) = RayObjYV Then
					INDEXofVIGSET = I2
					Exit For
				End If
			Next 
		End If
		'Ipupil=1　の時はX方向最大、Y方向＝０を瞬正推定する場合がある。これを光線入射瞳とへん径の
		'中心の比較に用いている。ただし、Ipupil=1の時には、siyは入射瞳の場合は、入射瞳半径を
		'てんじしてるが射出瞳の時にはK0における射出瞳半径X（入射点に対応する）を示している。
		'従って、射出瞳の時にはUNITの入力が変化して値の変わる可能性を秘めている。
		'この為、SIYIPZ（i）で評価すべきであり、　２．０．6以降で改良した。
		If RayAiming = 1 Then '２．２．３　光線追跡と同様にY方向SPDを計算する
			' SYB is the Clap(ASTOP) value under ray aiming; otherwise it is SAY1 when ASTOP is 0,
			' else SAY0, scaled by EntPupilScale. SYW1 makes NpupilDev steps span the diameter:
			' with SYB 5 and NpupilDev 20 the step is 0.5.
			SYB = Clap(ASTOP)
			SYW1 = SYB / (0.5 * NpupilDev)
		ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
			SYB = SAY1 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		ElseIf IncidentTelecen = 1 And Not ASTOP = 0 Then
			SYB = SAY0 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		ElseIf ASTOP = 0 Then
			SYB = SAY1 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		Else
			SYB = SAY0 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		End If
		If RayAiming = 1 Then
		ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
			YcosL = YcosLo
			YcosU = YcosUp
			XcosL = XcosLo
			XcosU = XcosUp
			SYR = (YcosU - YcosL) / NpupilDev
			SXR = (XcosU - XcosL) / NpupilDev
		End If
		IR = 1
		IRE = 0
		ITR = 0
		If RayAiming = 1 Then
			' The start sits half a step outside the edge, so the first row lands at cell centres.
			' With the example above, rows run -4.75, -4.25 … 4.75.
			DY = (-SYB) - SYW1 * 0.5
		ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
			DY = (-SYB) - SYW1 * 0.5
		Else
			'２．１７追加行　７行
			YY = YcosL - SYR * 0.5
			YYC = -SXR * 0.5
		End If
		For IQ = 1 To NpupilDev
			If RayAiming = 1 Then
				DY = DY + SYW1
				DXREF = -SYW1 * 0.5
				' For an on-axis object only the DY<=0 half is traced, since the other half
				' mirrors it.
				If XO = 0 And DY > 0 Then Exit For
			ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
				DY = DY + SYW1
				DXREF = -SYW1 * 0.5
				If XO = 0 And DY > 0 Then Exit For
			Else
				YY = YY + SYR
				YYC = -SXR * 0.5
				If XO = 0 And YY > 0 Then Exit For
			End If
			For NY = 1 To NpupilDevH
				If RayAiming = 1 Then
					' Columns take only positive DXREF (0.25, 0.75 … 4.75 in the example), so one
					' side of the pupil is sampled.
					DXREF = DXREF + SYW1
					If DXREF > SYB Then Exit For
				ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
					DXREF = DXREF + SYW1
					If DXREF > SYB Then Exit For
				Else
					YYC = YYC + SXR
					If YYC > XcosU Then Exit For
					' r11 is the third direction cosine; a negative value means the cosine pair
					' lies outside the unit circle and the row ends. Flipping its sign for a
					' negative distance keeps Th(0)+EntPupil over r11 positive, so DY and DXREF
					' follow the sign of the cosines.
					r11 = 1 - (YY ^ 2 + YYC ^ 2)
					If r11 < 0 Then Exit For
					r11 = Math.Sqrt(r11)
					If Th(0) + EntPupil < 0 Then r11 = -r11
					DY = (Th(0) + EntPupil) * YY / r11 + XO
					DXREF = (Th(0) + EntPupil) * YYC / r11 + YO
				End If
				temp = Math.Sqrt(DXREF * DXREF + DY * DY)
				' Only grid points inside radius SYB get a row; WA counts all of them, traced or
				' not.
				If temp <= SYB Then
					WA = WA + 1
					SpdMemory(WA, 0) = 0
					IPupilMemory(WA) = 0
					If RayAiming = 1 Then
						'２．１３追記　４	'２．３１追記　７行
						RR = 0
						PXE = DY
						PYE = DXREF
						' RayStop with IREFL forced to 1 aims the ray at the stop point. DY and
						' DXREF are then reset to the plane hit minus the centre values (PlaneYe
						' minus PlaneYeCt, PlaneXe minus PlaneXeCt) for tracing. Other
						' RayAimingEasy values use RayStopEP.
						If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
							IREFL = 1
							RayStop(IREFL, XO, YO, ZO, PXE, PYE, RR, ITR)
							DY = PlaneYe - PlaneYeCt
							DXREF = PlaneXe - PlaneXeCt
						Else
							RayStopEP(PXE, PYE, DY, DXREF, RR)
						End If
					Else
						PXE = DY
						PYE = DXREF
					End If
					IPATH = 1
					NTR = 0
					If RayAiming = 1 Then
					ElseIf IncidentTelecen = 1 Then
						SS = DY
					Else
						SS = DY
					End If
					' A nonzero VigCheck marks the ray vignetted with code -1 in both IERRAY slots
					' instead of tracing it.
					If VigCheck(SYB, XO, PXE, PYE) <> 0 Then
						IERRAY(1) = -1
						IERRAY(2) = -1
						DY = PXE
						DXREF = PYE
					Else
						OPDcalFlag = 0
						If RayAiming = 1 Then
							If RR = 0 Then
								TSKEW(IR, IPATH, XO, YO, ZO, DY, DXREF, NTRAN, ITR)
							End If
							' The grid coordinates are put back after aiming, so PupilMemory
							' stores the sampled pupil point, not the aimed one.
							DY = PXE
							DXREF = PYE
						Else
							TSKEW(IR, IPATH, XO, YO, ZO, SS, DXREF, NTRAN, ITR)
						End If
					End If
					' IERRAY(1)=0 after TSKEW counts as transmitted. Columns 3 and 4 hold the
					' image position relative to the chief ray, column 5 OPDval times 1000 over
					' the wavelength, and columns 6-8 the Msurf data 10 to 12. Failed rays keep
					' their pupil point and store the error code in column 0.
					If IERRAY(1) = 0 Then
						IRE = IRE + 1
						SpdMemory(WA, 1) = DY
						SpdMemory(WA, 2) = DXREF
						SpdMemory(WA, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
						SpdMemory(WA, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
						SpdMemory(WA, 5) = OPDval * 1000 / WaveLen(CInt(WaveNbrV))
						SpdMemory(WA, 6) = DataMemory(Msurf, 10)
						SpdMemory(WA, 7) = DataMemory(Msurf, 11)
						SpdMemory(WA, 8) = DataMemory(Msurf, 12)
						PupilMemory(WA, 1) = DY
						PupilMemory(WA, 2) = DXREF
					Else
						SpdMemory(WA, 0) = IERRAY(2)
						IPupilMemory(WA) = IERRAY(2)
						'２．０．４追記　１行
						PupilMemory(WA, 1) = DY
						PupilMemory(WA, 2) = DXREF
					End If
				End If
			Next NY
		Next IQ
		' Npupili(1) is every sampled point; Npupilii(1) is only the transmitted ones.
		Ny = WA
		Nx = IRE
		Npupili(1) = Ny
		Npupilii(1) = Nx
		PupilPosition = 0
		'２．２．３ 2006/2/21 4行に分割
		PupilShift = 0
		' Ray aiming leaves position and shift at zero. A telecentric system with the stop on
		' surface 0 shifts by XO. Any other nonzero stop places the pupil at EntPupil, shifted by
		' PlaneYeCt as left by tracing.
		If RayAiming = 1 Then
		ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
			PupilShift = XO
		ElseIf IncidentTelecen = 1 And Not ASTOP = 0 Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		ElseIf Not ASTOP = 0 Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		End If
		'２．０．２追記（１行）
		PupilRadius = SYB
		' With no transmitted ray the caller gets NoTransFlag 1. The cursor is reset and file
		' number 9 is closed here, so callers should stop on this flag.
		If Nx <= 0 Then
			NoTransFlag = 1
			MsgBox("透過光線がありません（spdwidecheck)", MsgBoxStyle.OkOnly, AppName)
			Cursor.Current = Cursors.Default
			FileClose(9)
		End If
	End Sub
	''' <summary>
	''' Same grid trace as SPDwideCheck without the ray-aiming path or the distant-object override;
	''' DY and DXREF go straight to VigCheck and TSKEW.
	''' </summary>
	Private Sub SPDAplanaCheck(ByRef NoTransFlag As Short)
		NoTransFlag = 0
		Dim XX, YY, XO, YO, ZO, temp, SYW1, r11 As Double
		Dim SS, SX, YcosL, YcosU, XcosL, XcosU As Double
		Dim J, Nx, Ny, IYA, IYAmax As Short
		Dim IQ As Short
		Dim IRR As Short
		Dim i As Short
		Dim IPATH, WA As Short
		RayInterFace = 0
		Dim NpupilSave As Integer
		NpupilSave = NpupilDev
		NpupilDev = NpupilSPD
		Dim NpupilDevH As Integer
		NpupilDevH = CInt(NpupilDev / 2)
		RoutG.Text = "スポットダイアグラム"
		Cursor.Current = Cursors.WaitCursor
		XO = RayObjYV * SCY0
		YO = RayObjXV * SCY0
		ZO = RayObjZV * SCY0
		Nstop = ASTOP
		Dim IREFL As Short
		Dim NMinimum As Short
		IREFL = SPDwaveNbr
		IPATH = 0
		Dim NTRAN As Short
		Dim NTR As Short
		NTRAN = 1
		WA = 0
		INDEXofVIGSET = 0
		Dim SY, DY, DXREF, DX, SYB, XR, XB As Double
		Dim IR, IRE As Short
		Dim ITR As Short
		Dim I2 As Short

		If SPDcallFlag = 0 Or VigEval = 1 Then
			For I2 = 1 To 5
				If Not RayObjYV = 0 And VigObjV(I2) = RayObjYV Then
					INDEXofVIGSET = I2
					Exit For
				End If
			Next 
		End If
		'Ipupil=1　の時はX方向最大、Y方向＝０を瞬正推定する場合がある。これを光線入射瞳とへん径の
		'中心の比較に用いている。ただし、Ipupil=1の時には、siyは入射瞳の場合は、入射瞳半径を
		'てんじしてるが射出瞳の時にはK0における射出瞳半径X（入射点に対応する）を示している。
		'従って、射出瞳の時にはUNITの入力が変化して値の変わる可能性を秘めている。
		'この為、SIYIPZ（i）で評価すべきであり、　２．０．6以降で改良した。
		If IncidentTelecen = 1 And ASTOP = 0 Then
			SYB = SAY1 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		ElseIf IncidentTelecen = 1 And Not ASTOP = 0 Then
			SYB = SAY0 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		ElseIf ASTOP = 0 Then
			SYB = SAY1 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		Else
			SYB = SAY0 * EntPupilScale
			SYW1 = SYB / (0.5 * NpupilDev)
		End If
		If AplanaticAiming = 1 And ObjNA > 0.1 Then
			YcosL = YcosLo
			YcosU = YcosUp
			XcosL = XcosLo
			XcosU = XcosUp
			SY = (YcosU - YcosL) / NpupilDev
			SX = (XcosU - XcosL) / NpupilDev
		End If
		IR = 1
		IRE = 0
		ITR = 0
		If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
			DY = -SYB - SYW1 * 0.5
		Else
			'２．１７追加行　７行
			YY = YcosL - SY * 0.5
			XX = -SX * 0.5
		End If
		For i = 1 To NpupilDev
			If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
				DY = DY + SYW1
				DXREF = -SYW1 * 0.5
				If XO = 0 And DY > 0 Then Exit For
			Else
				YY = YY + SY
				XX = -SX * 0.5
				If XO = 0 And YY > 0 Then Exit For
			End If
			For j = 1 To NpupilDevH
				If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
					DXREF = DXREF + SYW1
					If DXREF > SYB Then Exit For
				Else
					XX = XX + SX
					If XX > XcosU Then Exit For
					r11 = 1 - (YY ^ 2 + XX ^ 2)
					If r11 < 0 Then Exit For
					r11 = Math.Sqrt(r11)
					If Th(0) + EntPupil < 0 Then r11 = -r11
					DY = (Th(0) + EntPupil) * YY / r11 + XO
					DXREF = (Th(0) + EntPupil) * XX / r11 + YO
				End If
				temp = Math.Sqrt(DXREF * DXREF + DY * DY)
				If temp <= SYB Then
					WA = WA + 1
					SpdMemory(WA, 0) = 0
					IPupilMemory(WA) = 0
					IPATH = 1
					NTR = 0
					If IncidentTelecen = 1 Then
						SS = DY
					Else
						SS = DY
					End If
					OPDcalFlag = 0
					If VigCheck(SYB, XO, DY, DXREF) <> 0 Then
						IERRAY(1) = -1
						IERRAY(2) = -1
					Else
						Call TSKEW(IR, IPATH, XO, YO, ZO, SS, DXREF, NTRAN, ITR)
					End If
					If IERRAY(1) = 0 Then
						IRE = IRE + 1
						SpdMemory(WA, 1) = DY
						SpdMemory(WA, 2) = DXREF
						SpdMemory(WA, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
						SpdMemory(WA, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
						SpdMemory(WA, 5) = OPDval * 1000 / WaveLen(CInt(WaveNbrV))
						SpdMemory(WA, 6) = DataMemory(Msurf, 10)
						SpdMemory(WA, 7) = DataMemory(Msurf, 11)
						SpdMemory(WA, 8) = DataMemory(Msurf, 12)
						PupilMemory(WA, 1) = DY
						PupilMemory(WA, 2) = DXREF
					Else
						SpdMemory(WA, 0) = IERRAY(2)
						IPupilMemory(WA) = IERRAY(2)
						'２．０．４追記　１行
						PupilMemory(WA, 1) = DY
						PupilMemory(WA, 2) = DXREF
					End If
				End If
			Next j
		Next i
		Ny = WA
		Nx = IRE
		Npupili(1) = Ny
		Npupilii(1) = Nx
		PupilPosition = 0
		'２．２．３ 2006/2/21 4行に分割
		PupilShift = 0
		If IncidentTelecen = 1 And ASTOP = 0 Then
			PupilShift = XO
		ElseIf IncidentTelecen = 1 And Not ASTOP = 0 Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		ElseIf Not ASTOP = 0 Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		End If
		'２．０．２追記（１行）
		PupilRadius = SYB
		If Nx <= 0 Then
			NoTransFlag = 1
			MsgBox("透過光線がありません（spdaplanacheck)", MsgBoxStyle.OkOnly, AppName)
			Cursor.Current = Cursors.Default
			FileClose(9)
		End If
	End Sub
	Private Sub SingleSpotGeneration(ByRef iOptWV As Integer, ByRef YobjV As Double, ByRef XobjV As Double)
		' Any runtime error jumps to Label1, which only restores the cursor.
		On Error GoTo Label1
		Cursor.Current = Cursors.WaitCursor
		'２．２．５追記　５行
		MSPDobj = 1
		Dim KKK1, KOO1 As String
		Dim KAA1 As Short
		Dim UT1, UU1, VV1, UTO1, TempV As Double
		Dim R, r1, XXP, XXO, YYP, YYO As Double
		Dim Kv2, R2 As Double
		Dim Nv2, Nv2Re, IR2, IERIR2, I, WaveIncTemp, AX, AY, ANOK, AL, AN, ALE, ANE As Double
		Dim IQ As Short
		Dim IRR As Short
		Dim SX, SM, RX As Double
		Dim CX As Double
		Dim HX, HY As Double
		Dim NpupilSave As Integer
		Dim KAS As Object

		WaveIncTemp = iOptWV
		ReDim Kofm(8)
		ReDim Dsgn(8)

		' Airy-disk radius 0.61 times wavelength over ImgNA, with the wavelength scaled by 0.001;
		' for example 587.56 and NA 0.1 give about 3.584.
		DiffLimit(1) = 0.61 * WaveLen(1) * 0.001 / ImgNA

		If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
			TempV = FANG * YobjV
			If Math.Abs(TempV) >= 90 Then
				If Language = "ENG" Then
					MsgBox("Field Angle must be less than 90Deg.", , AppName)
				Else
					MsgBox("90度以上の角度が指定されました", , AppName)
				End If
				GoTo Label1
			End If
			' TempObjHtRate is tan of the field angle over tan of FANG. With FANG 20 and YobjV 0.5
			' the angle is 10 degrees and the rate is about 0.1763/0.3640 = 0.4845.
			TempV = Math.Tan(TempV * Pai / 180) / Math.Tan(FANG * Pai / 180)
			TempObjHtRate = TempV
		End If

		' MSPDobj is 1, so this runs once and fills Kofm(1); a nonzero IERIR2 from OptimSPDFunc2
		' shows a message and leaves through Label1.
		For IR2 = 1 To MSPDobj
			IERIR2 = 0
			Kv2 = YobjV
			Nv2 = XobjV
			'２．１７追記　１行
			If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
				Kv2 = TempObjHtRate
				Nv2 = 0
			End If
			SPDcallFlag = 1
			'２．０．２追記　７，８行
			Kofm(IR2) = OptimSPDFunc2(IR2, Kv2, Nv2, WaveIncTemp, IERIR2)
			If IERIR2 <> 0 Then
				If Language = "ENG" Then
					KAS = "Chief ray Not found For Field " & VB6.Format(Kv2, "0.000") & ", "
					KAS = KAS & vbCrLf & "Or no rays transmitted through whole system."
				Else
					KAS = "物体高 " & VB6.Format(Kv2, "0.000") & " に対する主光線を追跡できません。"
					KAS = KAS & vbCrLf & "あるいは全系透過光線が無い波長があります。"
				End If
				MsgBox(KAS, , AppName)
				Cursor.Current = Cursors.Default
				GoTo Label1
			End If
		Next IR2
		Cursor.Current = Cursors.Default
		Exit Sub
Label1:
		Cursor.Current = Cursors.Default

	End Sub
End Class
