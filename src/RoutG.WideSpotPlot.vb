Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form
	
	'SPDplotWide(). Add for version 14.43 Double Gauss Lens
	Private Sub SPDplotWide()
		Dim x0, y0 As Double
		Dim isuby, isubx As Short ' Counter for Sampling loop
		Dim Ylocal, ZImage As Double
		Dim I As Short
		Dim z, xp0, yp0 As Double
		Dim rayD As Double
		Dim tempStr As String = ""
		Dim iFlagR As Short
		
		' Memory variables used in this module
		Dim isave As Short
		Dim ipstart As Short
		Dim iwSingle As Short
		Dim nrayO As Short
		Dim ip, i1, isThak4 As Short
		
		Dim xp As Double
		Dim Pupil_X_Min, Pupil_Y_Min As Double
		
		' Added on Sep. 21, 2018
		Dim yc As Double
		Dim ycos As Double
		Dim xCos As Double
		Dim zCos As Double
		Dim yCos_min, Xcos_min As Double
		Dim yCos_max, Xcos_max As Double
		Dim yCosAp, Xcos_ap As Double
		
		'Setup multiple vignetting factors
		Dim WaveCt As Short
		WaveCt = 0
		
		'Assign Ray Interface Flag
		RayInterFace = 0
		Dim iNpupilDev As Short
		iNpupilDev = NpupilDev
		' Downstream routines read NpupilDev, so the spot-diagram grid size is swapped in here and
		' the caller's value is put back before leaving.
		NpupilDev = NpupilSPD
		Dim iC As Short
		' Integer division is not used here, so an odd count is rounded to even: 21 gives 10, 23
		' gives 12. Only the positive-x half of the pupil is traced, in iC columns.
		iC = NpupilDev / 2
		
		'Set name in Ray Evaluation list
		If Language = "ENG" Then
			Me.Text = "Spot Diagram"
		Else
			Me.Text = "スポットダイアグラム"
		End If
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		' initialize vignetting index
		INDEXofVIGSET = 0
		If VigEval = 1 Then
			For I = 1 To 5
				' The field must equal one of the five vignetting fields exactly. A zero field or
				' no match leaves the index at 0.
				If (RayObjYV <> 0.0) And (VigObjV(I) = RayObjYV) Then
					INDEXofVIGSET = I
					Exit For
				End If
			Next
		End If
		
		yc = RayObjYV * SCY0
		xp = RayObjXV * SCY0
		z = RayObjZV * SCY0
		' In ray aiming with |Th(0)| of at least 1e8, the field height comes from TempObjHtRate
		' and the x and z offsets are zero.
		If (RayAiming = 1) And (System.Math.Abs(Th(0)) >= 100000000) Then
			yc = TempObjHtRate * SCY0
			xp = 0.0# * SCY0
			z = 0.0# * SCY0
		End If
		
		' Determine the Entrance Pupil Diameter and number of rays to be traced.
		Nstop = ASTOP
		
		' set single (iwStart) wave option
		iwSingle = SPDwaveNbr
		ip = 0
		ipstart = 1
		isThak4 = 0
		
		' Incident Parallel Entrance Pupil
		If RayAiming = 1 Then
			Entr = Clap(ASTOP)
			' Entr is a pupil radius, so NpupilDev cells span the diameter 2*Entr. For example,
			' Entr = 10 and NpupilDev = 20 give EntrDelta = 1.
			EntrDelta = Entr / (0.5 * NpupilDev)
		ElseIf (IncidentTelecen = 1) And (ASTOP = 0) Then
			Entr = SAY1 * EntPupilScale
			EntrDelta = Entr / (0.5 * NpupilDev)
		ElseIf (IncidentTelecen = 1) And (ASTOP <> 0) Then
			Entr = SAY0 * EntPupilScale
			EntrDelta = Entr / (0.5 * NpupilDev)
		ElseIf (ASTOP = 0) Then
			Entr = SAY1 * EntPupilScale
			EntrDelta = Entr / (0.5 * NpupilDev)
		Else
			Entr = SAY0 * EntPupilScale
			EntrDelta = Entr / (0.5 * NpupilDev)
		End If
		
		' Added Aplanatic Condition on Nov. 16, 2019
		If (RayAiming = 1) Then
			' No Change
		ElseIf (AplanaticAiming = 1) And (ObjNA > 0.1) Then
			yCos_min = YcosLo
			yCos_max = YcosUp
			Xcos_min = XcosLo
			Xcos_max = XcosUp
			' In aplanatic aiming the grid is laid out in direction cosines rather than pupil
			' heights. Each cell is the cosine range divided by NpupilDev.
			yCosAp = (yCos_max - yCos_min) / NpupilDev
			Xcos_ap = (Xcos_max - Xcos_min) / NpupilDev
		End If
		
		' Trace all user-selected wavelengths if SPDwaveNbr = 0
		' Determine the shift in the pupil of the traced image points
		
		iWave = 1
		isave = 0
		nrayO = 0
		If (RayAiming = 1) Then
			' Starting half a cell below -Entr puts the first row at a cell centre: -9.5, -8.5 …
			' 9.5 for the numbers above.
			yRef = -Entr - EntrDelta * 0.5
		ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
			yRef = -Entr - EntrDelta * 0.5
		Else
			ycos = yCos_min - yCosAp * 0.5
			' The x cosine starts at zero rather than at Xcos_min, so this mode also samples only
			' the positive-x half.
			xCos = -Xcos_ap * 0.5
		End If
		For isuby = 1 To NpupilDev
			If (RayAiming = 1) Then
				yRef = yRef + EntrDelta
				' The first increment gives x = +EntrDelta/2, so columns run 0.5, 1.5 … and never
				' cover negative x.
				xRef = -EntrDelta * 0.5
			ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
				yRef = yRef + EntrDelta
				xRef = -EntrDelta * 0.5
			Else
				ycos = ycos + yCosAp
				xCos = -Xcos_ap * 0.5
			End If
			For isubx = 1 To iC
				If (RayAiming = 1) Then
					xRef = xRef + EntrDelta
					If (xRef > Entr) Then
						Exit For
					End If
				ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
					xRef = xRef + EntrDelta
					If (xRef > Entr) Then
						Exit For
					End If
				Else
					xCos = xCos + Xcos_ap
					If (xCos > Xcos_max) Then
						Exit For
					End If
					zCos = 1.0# - (ycos ^ 2.0# + xCos ^ 2.0#)
					' A negative value means the cosines do not form a unit direction, so the rest
					' of the row is skipped.
					If zCos < 0.0# Then Exit For
					zCos = Math.Sqrt(zCos)
					' The sign of zCos follows the pupil distance, so the projected height keeps
					' the sign of ycos.
					If (Th(0) + EntPupil) < 0.0# Then
						zCos = -zCos
					End If
					yRef = (Th(0) + EntPupil) * ycos / zCos + yc
					xRef = (Th(0) + EntPupil) * xCos / zCos + xp
				End If
				rayD = System.Math.Sqrt(xRef * xRef + yRef * yRef)
				' Only grid points inside the pupil circle are counted, so isave numbers the rays
				' inside the pupil, starting at 1.
				If rayD <= Entr Then
					isave = isave + 1
					If (RayAiming = 1) Then
						iFlagR = 0
						' x0 takes the y pupil coordinate and y0 the x one; RayStop and VigCheck
						' receive them in that order.
						x0 = yRef
						y0 = xRef
						' Getting Sagittal Images : RayAimEasy = 0
						' Part of Spot Diagram : RayAimEasy = 1
						If (RayAimingEasy = 0) Or (RayAimingEasy = 1) Then
							RayStop(iWave, yc, xp, z, x0, y0, iFlagR, isThak4)
							' After aiming, the pupil point is stored relative to the chief ray.
							yRef = PlaneYe - PlaneYeCt
							xRef = PlaneXe - PlaneXeCt
						Else
							RayStopEP(x0, y0, yRef, xRef, iFlagR)
						End If
						SPDwV1(isave, 1) = yRef
						SPDwV1(isave, 2) = xRef
						SPDwV1(isave, 3) = x0
						SPDwV1(isave, 4) = y0
						SPDwV1(isave, 5) = IERRAY(1)
						SPDwV1(isave, 6) = IERRAY(2)
					End If
					SpdMemory(isave, 0) = 0
					IPupilMemory(isave) = 0
					
					SPDtran(isave, iWave) = 0
					ip = 1
					i1 = 0
					If (RayAiming = 1) Then
						' Do nothing
						' Position of blur is not that important
						' REPLACED BY PLANEYE - PLANEYECT
					ElseIf (IncidentTelecen = 1) Then
						Ylocal = yRef
					Else
						Ylocal = yRef
					End If
					If RayAiming <> 1 Then
						x0 = yRef
						y0 = xRef
					End If
					' A vignetted ray is flagged -1 in both error slots and keeps its pupil point
					' for the pupil map.
					If VigCheck(Entr, yc, x0, y0) Then
						IERRAY(1) = -1
						IERRAY(2) = -1
						' Save the Spot Shift Point
						yRef = x0
						xRef = y0
					Else
						OPDcalFlag = 0
						' Calculation of Spot Shift at Exit Pupil
						' by tracing chief ray with OPD = 0
						' Get Plane Ye and Plane Xe for chief ray
						If RayAiming = 1 Then
							If iFlagR = 0 Then
								TSKEW(iWave, ip, yc, xp, z, yRef, xRef, ipstart, isThak4)
								' Reset yRef and xRef with chief rays values
							End If
							yRef = x0
							xRef = y0
						Else
							TSKEW(iWave, ip, yc, xp, z, Ylocal, xRef, ipstart, isThak4)
						End If
					End If
					
					
					' IERRAY(1) = 0 means the ray reached the image. Its spot position is stored
					' relative to the chief ray.
					If IERRAY(1) = 0 Then
						nrayO = nrayO + 1
						SpdMemory(isave, 0) = 0
						SpdMemory(isave, 1) = yRef
						SpdMemory(isave, 2) = xRef
						SpdMemory(isave, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
						SpdMemory(isave, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
						SPDYsave(isave, iWave) = SpdMemory(isave, 3)
						SPDXsave(isave, iWave) = SpdMemory(isave, 4)
						' OPD is scaled by 1000 over the wavelength; for example, OPDval = 0.0005
						' with WaveLen = 0.5 gives 1.
						SpdMemory(isave, 5) = OPDval * 1000.0# / WaveLen(WaveNbrV)
						SpdMemory(isave, 6) = DataMemory(Msurf, 10) '  1/12/07
						SpdMemory(isave, 7) = DataMemory(Msurf, 11) '  1/12/07
						SpdMemory(isave, 8) = DataMemory(Msurf, 12) '  1/12/07
						PupilMemory(isave, 1) = yRef
						PupilMemory(isave, 2) = xRef
					Else
						SpdMemory(isave, 0) = IERRAY(2)
						IPupilMemory(isave) = IERRAY(2)
						PupilMemory(isave, 1) = yRef
						PupilMemory(isave, 2) = xRef
					End If
					' SPDtran is 0 for a transmitted ray and holds the IERRAY(2) code otherwise.
					SPDtran(isave, iWave) = SpdMemory(isave, 0)
					SPDwV1(isave, 0) = SpdMemory(isave, 0)
				End If
			Next isubx
		Next isuby
		' isave counts rays inside the pupil and nrayO counts those that reached the image. The
		' first pass is stored under wavelength 1.
		Nspdi = isave
		Nspdii = nrayO
		NSPDsave(iWave) = isave
		NSPDtran(iWave) = nrayO
		Npupili(1) = Nspdi
		Npupilii(1) = Nspdii
		' Added on Sep. 19, 2018
		' Add Pupil Position on the Spot Diagram
		' Reset PupilPosition to zero
		' Default to telecentric entrance pupil
		' Non-telecentric case to be determined below
		PupilPosition = 0.0#
		' Vertical shift to be added to the X scale
		PupilShift = 0.0#
		If (RayAiming = 1) Then
			PupilPosition = EntPupil
			' Vertical shift added
			PupilShift = PlaneYeCt
		ElseIf (IncidentTelecen = 1) And (ASTOP = 0) Then
			PupilShift = yc
		ElseIf (IncidentTelecen = 1) And (ASTOP <> 0) Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		ElseIf (ASTOP <> 0) Then
			PupilPosition = EntPupil
			PupilShift = PlaneYeCt
		End If
		PupilRadius = Entr
		' Draw Base Spot Coordinate for Single Wavelength Case Only
		If SPDwaveNbr = 1 Then PlotSPDbase()
		
		' Calculate SPD statistics
		StatSpdData()
		
		' Double Gauss Lens multiple spot diagrams
		If (SPDwaveNbr = 0) Then
			iwStart = 1
			iwEnd = Nwave
		Else
			iwStart = SPDwaveNbr
			iwEnd = SPDwaveNbr
		End If
		
		SPDR(0) = 0.0#
		SPDX(0) = 0.0#
		SPDY(0) = 0.0#
		ZImage = 0.0#
		For iWave = iwStart To iwEnd
			' ZImage is reused as the sum of weights. For example, weights 1, 2 and 1 give 4, so
			' the middle wavelength carries half.
			ZImage = ZImage + WaveWgt(iWave)
		Next iWave
		
		For iWave = iwStart To iwEnd
			
			' Wavelength 1 was traced in the first pass, so here it is only replotted and
			' weighted.
			If iWave = 1 Then
				' Replot Spot Diagram data after statistics data is available
				If SPDwaveNbr = 1 Then PlotSPDdata()
				SPDR(0) = SPDR(0) + SPDR(iWave) * WaveWgt(iWave) / ZImage
				SPDX(0) = SPDX(0) + SPDX(iWave) * WaveWgt(iWave) / ZImage
				SPDY(0) = SPDY(0) + SPDY(iWave) * WaveWgt(iWave) / ZImage
			ElseIf (iWave = SPDwaveNbr) Or (SPDwaveNbr = 0) Then
				' Reinitialize Pupil Tracing for additional wavelengths
				If (RayAiming = 1) Then
					yp0 = 0.0#
					xp0 = 0.0#
					ChiefTraceWV(yc, xp, z, iWave, yp0, xp0, isThak4)
				End If
				isave = 0
				nrayO = 0
				
				'SSpupil=============================================
				If (RayAiming = 1) Then
					yRef = -Entr - EntrDelta * 0.5
				ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
					yRef = -Entr - EntrDelta * 0.5
				Else
					ycos = yCos_min - yCosAp * 0.5
					xCos = -Xcos_ap * 0.5
					zCos = 1.0# - (ycos ^ 2.0# + xCos ^ 2.0#)
					zCos = Math.Sqrt(zCos)
					If (Th(0) + EntPupil) < 0.0# Then
						zCos = -zCos
					End If
					yRef = (Th(0) + EntPupil) * ycos / zCos + yc
					xRef = (Th(0) + EntPupil) * xCos / zCos + xp
				End If
				For isuby = 1 To NpupilDev
					If (RayAiming = 1) Then
						yRef = yRef + EntrDelta
						xRef = -EntrDelta * 0.5
					ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
						yRef = yRef + EntrDelta
						xRef = -EntrDelta * 0.5
					Else
						ycos = ycos + yCosAp
						xCos = -Xcos_ap * 0.5
					End If
					For isubx = 1 To iC
						If (RayAiming = 1) Then
							xRef = xRef + EntrDelta
							If (xRef > Entr) Then
								Exit For
							End If
						ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
							xRef = xRef + EntrDelta
							If (xRef > Entr) Then
								Exit For
							End If
						Else
							xCos = xCos + Xcos_ap
							If (xCos > Xcos_max) Then
								Exit For
							End If
							zCos = 1.0# - (ycos ^ 2.0# + xCos ^ 2.0#)
							If zCos < 0.0# Then Exit For
							zCos = Math.Sqrt(zCos)
							If (Th(0) + EntPupil) < 0.0# Then
								zCos = -zCos
							End If
							yRef = (Th(0) + EntPupil) * ycos / zCos + yc
							xRef = (Th(0) + EntPupil) * xCos / zCos + xp
						End If
						rayD = Math.Sqrt(xRef * xRef + yRef * yRef)
						If rayD <= Entr Then
							isave = isave + 1
							' Daisy Chained from Previous Vignetting Calculation
							If (RayAiming = 1) Then
								iFlagR = 0
								x0 = yRef
								y0 = xRef
								' Getting Sagittal Images : RayAimEasy = 0
								' Part of Spot Diagram : RayAimEasy = 1
								If (RayAimingEasy = 0) Or (RayAimingEasy = 1) Then
									RayStop(iWave, yc, xp, z, x0, y0, iFlagR, isThak4)
									yRef = PlaneYe - PlaneYeCt
									xRef = PlaneXe - PlaneXeCt
								Else
									RayStopEP(x0, y0, yRef, xRef, iFlagR)
								End If
								SPDwV1(isave, 1) = yRef
								SPDwV1(isave, 2) = xRef
								SPDwV1(isave, 3) = x0
								SPDwV1(isave, 4) = y0
								SPDwV1(isave, 5) = IERRAY(1)
								SPDwV1(isave, 6) = IERRAY(2)
							End If
							SpdMemory(isave, 0) = 0
							SPDtran(isave, iWave) = 0
							ip = 1
							i1 = 0
							If (RayAiming = 1) Then
								' Do nothing
								' Position of blur is not that important
								' REPLACED BY PLANEYE - PLANEYECT
							ElseIf (IncidentTelecen = 1) Then
								Ylocal = yRef
							Else
								Ylocal = yRef
							End If
							If RayAiming <> 1 Then
								x0 = yRef
								y0 = xRef
							End If
							If VigCheck(Entr, yc, x0, y0) Then
								IERRAY(1) = -1
								IERRAY(2) = -1
								' Save the Spot Shift Point
								yRef = x0
								xRef = y0
							Else
								OPDcalFlag = 0
								' Calculation of Spot Shift at Exit Pupil
								' by tracing chief ray with OPD = 0
								' Get Plane Ye and Plane Xe for chief ray
								' Daisy Chained from Previous Vignetting Calculation
								tempRayInterFace = RayInterFace
								RayInterFace = 0
								If RayAiming = 1 Then
									If iFlagR = 0 Then
										TSKEW(iWave, ip, yc, xp, z, yRef, xRef, ipstart, isThak4)
										' Reset yRef and xRef with chief rays values
									End If
									yRef = x0
									xRef = y0
								Else
									TSKEW(iWave, ip, yc, xp, z, Ylocal, xRef, ipstart, isThak4)
								End If
								RayInterFace = tempRayInterFace
							End If
							If IERRAY(1) = 0 Then
								nrayO = nrayO + 1
								SpdMemory(isave, 0) = 0
								SpdMemory(isave, 1) = yRef
								SpdMemory(isave, 2) = xRef
								SpdMemory(isave, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
								SpdMemory(isave, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
								SPDYsave(isave, iWave) = SpdMemory(isave, 3)
								SPDXsave(isave, iWave) = SpdMemory(isave, 4)
								SpdMemory(isave, 5) = OPDval * 1000.0# / WaveLen(WaveNbrV)
								SpdMemory(isave, 6) = DataMemory(Msurf, 10) '  1/12/07
								SpdMemory(isave, 7) = DataMemory(Msurf, 11) '  1/12/07
								SpdMemory(isave, 8) = DataMemory(Msurf, 12) '  1/12/07
							Else
								SpdMemory(isave, 0) = IERRAY(2)
							End If
							SPDtran(isave, iWave) = SpdMemory(isave, 0)
						End If
					Next isubx
				Next isuby
				Nspdi = isave
				Nspdii = nrayO
				NSPDsave(iWave) = isave
				NSPDtran(iWave) = nrayO
				Npupili(iWave) = Nspdi
				Npupilii(iWave) = Nspdii
				
				' Calculate SPD statistics
				StatSpdData()
				
				If SPDwaveNbr <> 0 Then
					PlotSPDbase()
					PlotSPDdata()
				End If
			Else
				' Wavelengths that are not selected report no rays.
				Npupili(iWave) = 0
				Npupilii(iWave) = 0
			End If
		Next iWave
		
		' All statistics are computed before any drawing, so the base is drawn once and each
		' wavelength is plotted over it.
		If SPDwaveNbr = 0 Then
			PlotSPDbase()
			For iWave = 1 To Nwave
				PlotSPDdata()
			Next iWave
		End If
		
		PlotStatSpd()
		PlotPupilBase(Pupil_X_Min, Pupil_Y_Min)
		PlotPupildata(Pupil_X_Min, Pupil_Y_Min)
		
		'+++ RESET SYSTEM DATA AFTER SPD CALCULATION:
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' RayInterFace is left at 2 on exit, whatever its value on entry.
		RayInterFace = 2
		NpupilDev = iNpupilDev
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
End Class
