' Traces rays for optimization: each routine turns a normalized field point and pupil point into
' object coordinates and a pupil target. It then traces the chief ray with ChiefTrace_forOptimRay,
' copies its results, and traces one skew ray with TSKEW_forOptim. Data moves largely through
' module-level arrays and flags such as DataMemory, Ray, ChiefMemory, ChiefCOY, RayInterFace,
' Nstop, RayPupilY/X and CaObOffFlag. The order of reset, chief trace, copy and skew trace
' therefore matters. OptimRayFuncWide adds aiming at the stop and an infinite-object field-angle
' mapping, while OptimRayFunc uses only the SAY0 or aplanatic pupil rules.
Option Strict Off
Option Explicit On
Partial Module NMinterface
	
	''' <summary>
	''' Traces the chief ray and then one skew ray for a field point (RayObjY, RayObjX) and a pupil
	''' point (RayRefY, RayRefX). iErrFlag ends as 0 on success, 1 when the chief ray trace fails,
	''' the field angle reaches 90 degrees or a run-time error occurs, and 2 when RayStop or
	''' RayStopEP reports a failure in Q.
	''' </summary>
	Private Sub OptimRayFuncWide(ByRef TypeW As String, ByRef RayObjY As Object, ByRef RayObjX As Object, ByRef RayRefY As Object, ByRef RayRefX As Object, ByRef iErrFlag As Object)
		
		
		' RayRefY, RayRefX are used by EP
		
		Dim j As Integer
		
		Dim RayRefX1 As Double
		Dim RayObjY1 As Double
		Dim RayRefY1 As Double
		Dim RayObjX1 As Double
		Dim RayObjZ1 As Double
		Dim RayObjYW As Double
		Dim RayObjZW As Double
		Dim RayObjXW As Double
		Dim RayRefYW As Double
		Dim RayRefXW As Double
		Dim AstigMono As Short
		
		Dim FIELDY As Double
		Dim FIELDX As Double
		
		Dim XXX As Short
		Dim SSS As Short
		
		Dim HITFLG As Short
		Dim MemBuffRayY As Double
		Dim MemBuffRayX As Double
		Dim ObY As Double
		
		Dim ObX As Double
		Dim HEYT As Double
		Dim PPX As Double
		Dim PPY As Double
		Dim BB As Short
		Dim HH As Short
		Dim WW As Double
		Dim WX As Double
		Dim WZ As Double
		Dim FFFX As Double
		Dim FFFY As Double
		Dim Q As Short
		
		' The Object arguments are converted to Double here, which Option Strict Off allows. Later
		' steps work on these copies, though the chief trace and the field-angle step still read
		' RayObjY itself.
		RayObjY1 = RayObjY
		RayObjX1 = RayObjX
		RayRefY1 = RayRefY
		RayRefX1 = RayRefX
		
		iErrFlag = 0
		On Error GoTo ERRORJUMP
		
		' Columns 1 to 8 of DataMemory for surfaces 1 to Msurf are set to 1.0E+15 before each
		' trace, so values from a previous call cannot carry over. Row 0 is left untouched.
		For j = 1 To Msurf
			DataMemory(j, 1) = 1.0E+15
			DataMemory(j, 2) = 1.0E+15
			DataMemory(j, 3) = 1.0E+15
			
			DataMemory(j, 4) = 1.0E+15
			DataMemory(j, 5) = 1.0E+15
			DataMemory(j, 6) = 1.0E+15
			
			DataMemory(j, 7) = 1.0E+15
			DataMemory(j, 8) = 1.0E+15
		Next 
		
		'マウスポインタを待機中の形状に変更する
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		RayObjYW = RayObjY1
		RayObjXW = RayObjX1
		RayObjZW = 0
		
		
		' A first thickness of 1.0E+8 or more is treated as an infinite object, and RayObjY is
		' then read as a fraction of the field angle FANG.
		If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
			
			'  ****** [Th(0)=INFINITY] ******
			Dim FI As Double
			FI = FANG * RayObjY
			' Tan has no finite value at 90 degrees, so the sub returns before any trace with
			' iErrFlag set to 1.
			If System.Math.Abs(FI) >= 90.0# Then
				If Language = "ENG" Then
					MsgBox("Field Angle must be less than 90Deg.", MsgBoxStyle.OkOnly, AppName)
				Else
					MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
				End If
				iErrFlag = 1
				Exit Sub
			End If
			' The angle is mapped to a tangent ratio. For example, with FANG = 20 and RayObjY =
			' 0.5, FI = 10 and tan 10° / tan 20° ≈ 0.1763 / 0.3640 ≈ 0.484, which becomes
			' RayObjYW.
			FI = System.Math.Tan(FI * 3.14159265358979 / 180.0#) / System.Math.Tan(FANG * 3.14159265358979 / 180.0#)
			
			RayObjYW = FI
			RayObjXW = 0.0#
			RayObjZW = 0.0#
			
		End If
		
		RayObjYtemp = RayObjYW
		RayObjXtemp = RayObjXW
		
		
		RayRefYW = RayRefY1
		RayRefXW = RayRefX1
		
		
		WaveNbrV = 1
		' RayObjZW is 0 on both paths above, so HEYT is always 0 here.
		ObY = RayObjYW * SCY0
		ObX = RayObjXW * SCY0
		HEYT = RayObjZW * SCY0
		
		
		'    ++++ NEED SPECIAL TREATMENT ++++
		'    PUPIL X & Y ARE IN INITIAL X & Y SYSTEM
		If RayAiming = 1 Then
		Else
			
			' Without ray aiming, the pupil scale depends on the stop. SAY1 is used when ASTOP is
			' 0 and SAY0 otherwise. A telecentric object with ASTOP 0 also adds the object offset,
			' so the pupil point follows the field. With aplanatic aiming and ObjNA above 0.1, PPY
			' and PPX are set further down instead.
			If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
				If IncidentTelecen = 1 And ASTOP = 0 Then
					PPY = ObY + RayRefYW * SAY1
					PPX = ObX + RayRefXW * SAY1
					BB = WaveNbrV
				ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then 
					PPY = RayRefYW * SAY0
					PPX = RayRefXW * SAY0
					BB = WaveNbrV
				Else
					If ASTOP = 0 Then
						PPY = RayRefYW * SAY1
						PPX = RayRefXW * SAY1
						BB = WaveNbrV
					Else
						PPY = RayRefYW * SAY0
						PPX = RayRefXW * SAY0
						BB = WaveNbrV
					End If
				End If
			End If
		End If
		RayInterFace = 1        ' IN GLASS
		
		Nstop = ASTOP
		BB = 1
		
		'  +++++ GO TRACE CHIEF RAY +++++
		
		ICENT = 1
		HH = 0 'HH:HITFLAG
		If ASTOP >= 1 Then HH = 1
		HITFLG = 1
		MemBuffRayY = 0.0#
		MemBuffRayX = 0.0#
		' The trace reports failure through ChiefRayError rather than Q. On failure, RayInterFace
		' is taken back from tempRayInterFace before the sub exits.
		ChiefTrace_forOptimRay(RayObjY, iErrFlag, ObY, ObX, HEYT, BB, MemBuffRayY, MemBuffRayX, HITFLG)
		
		If ChiefRayError Then
			RayInterFace = tempRayInterFace         ' IN GLASS
			
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			iErrFlag = 1
			RayObjYW = RayObjY1
			RayObjXW = RayObjX1
			RayObjZW = RayObjZ1
			
			RayRefYW = RayRefY1
			RayRefXW = RayRefX1
			
			
			Exit Sub
		End If
		
		' Thirteen values from the last surface's Ray row, and column 1 of Ray for surfaces 0 to
		' Msurf, are copied after the chief trace and before the skew trace.
		For SSS = 0 To 12
			ChiefMemory(SSS) = Ray(Msurf, SSS)
		Next SSS
		
		For XXX = 0 To Msurf
			ChiefCOY(XXX) = Ray(XXX, 1)
		Next 
		
		'  +++++ GO TRACE COMA FREE RAY +++++
		'    ++++ NEED SPECIAL TREATMENT ++++
		'    PUPIL X & Y ARE IN INITIAL X & Y SYSTEM
		
		If RayAiming = 1 Then
			
			' Pupil coordinates are scaled by the stop's clear aperture. For example, RayRefY =
			' 0.7 with Clap(ASTOP) = 10 gives FIELDY = 7.
			FIELDY = RayRefYW * Clap(ASTOP)
			FIELDX = RayRefXW * Clap(ASTOP)
			
			' With RayAimingEasy at 0 or 1, RayStop solves for the stop point, and the pupil
			' target is its offset from the chief ray's PlaneYeCt and PlaneXeCt. Any other value
			' uses RayStopEP, which returns PPY and PPX directly.
			If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
				RayStop(BB, ObY, ObX, HEYT, FIELDY, FIELDX, Q, HITFLG)
				If Q Then
					iErrFlag = 2
					Exit Sub
				End If
				PPY = PlaneYe - PlaneYeCt
				PPX = PlaneXe - PlaneXeCt
			Else
				RayStopEP(FIELDY, FIELDX, PPY, PPX, Q)
				' After a RayStopEP failure the sub does not exit, but the Q check before the skew
				' trace skips that trace.
				If Q Then iErrFlag = 2
			End If
			
			
		Else
			If AplanaticAiming = 1 And ObjNA > 0.1 Then
				' AplanaticRef gives direction cosines for the upper, lower and centre rays. The
				' pupil coordinate interpolates from the centre toward the upper edge when
				' positive and toward the lower edge when negative. For example, RayRefY = 0.5,
				' YcosCen = 0 and YcosUp = 0.3 give WW = 0.15.
				AplanaticRef(ObY, ObX, HEYT, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
				
				If RayRefYW >= 0 Then
					WW = YcosCen + RayRefYW * (YcosUp - YcosCen)
				Else
					WW = YcosCen + RayRefYW * (YcosCen - YcosLo)
				End If
				If RayRefXW >= 0 Then
					WX = XcosCen + RayRefXW * (XcosUp - XcosCen)
				Else
					WX = XcosCen + RayRefXW * (XcosCen - XcosLo)
				End If
				WZ = System.Math.Sqrt(1.0# - (WW ^ 2 + WX ^ 2))
				' Flipping WZ's sign when Th(0) + EntPupil is negative keeps (Th(0) + EntPupil) /
				' WZ positive, so the projected pupil point keeps the sign of WW and WX.
				If Th(0) + EntPupil < 0 Then WZ = -WZ
			End If
		End If
		RayInterFace = 0        ' IN GLASS
		
		Nstop = ASTOP
		BB = WaveNbrV
		HH = 1
		AstigMono = 1
		HITFLG = 1
		
		If RayAiming = 1 Then
		Else
			
			If AplanaticAiming = 1 And ObjNA > 0.1 Then
				' The chosen direction is projected to the entrance pupil plane. For example, a
				' distance of 100 with WW = 0.15 and WZ ≈ 0.989 gives PPY ≈ 15.17 + ObY.
				PPY = (Th(0) + EntPupil) * WW / WZ + ObY
				FFFY = PPY
				If System.Math.Abs(FFFY) < 0.000001 Then
					FFFY = 0.0#
				End If
				
				PPX = (Th(0) + EntPupil) * WX / WZ + ObX
				FFFX = PPX
				If System.Math.Abs(FFFX) < 0.00001 Then
					FFFX = PPX + 0.00001
				End If
			End If
		End If
		'    +++++ Change 2.1. (in PlanoOff.Frm) +++++
		RayPupilY = PPY
		RayPupilX = PPX
		
		'*********************
		HH = 0
		AstigMono = 1
		If RayAiming = 1 Then
			' In the RayStop path, a nonzero Q has already exited, so this check matters only
			' after RayStopEP.
			If Q = 0 Then ' MONO
				
				' CaObOffFlag is raised only for the duration of the skew trace. The error handler
				' also clears it, so a failure inside TSKEW_forOptim does not leave it set.
				CaObOffFlag = 1
				
				TSKEW_forOptim(BB, HH, ObY, ObX, HEYT, PPY, PPX, AstigMono, HITFLG)
				CaObOffFlag = 0
			End If
		Else
			CaObOffFlag = 1
			TSKEW_forOptim(BB, HH, ObY, ObX, HEYT, PPY, PPX, AstigMono, HITFLG)
			CaObOffFlag = 0
			
		End If
		
		RayObjYW = RayObjY1
		RayObjXW = RayObjX1
		RayObjZW = RayObjZ1
		
		RayRefYW = RayRefY1
		RayRefXW = RayRefX1
		
		
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
		
' Any run-time error after On Error lands here, sets iErrFlag to 1, clears CaObOffFlag and
' restores the cursor.
ERRORJUMP: 
		
		RayObjYW = RayObjY1
		RayObjXW = RayObjX1
		RayObjZW = RayObjZ1
		
		RayRefYW = RayRefY1
		RayRefXW = RayRefX1
		
		CaObOffFlag = 0
		iErrFlag = 1
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Same chief-then-skew sequence as OptimRayFuncWide, but without ray aiming or the
	''' infinite-object angle mapping. The skew trace always runs once the chief trace succeeds.
	''' </summary>
	Private Sub OptimRayFunc(ByRef TypeW As String, ByRef RayObjY As Object, ByRef RayObjX As Object, ByRef RayRefY As Object, ByRef RayRefX As Object, ByRef iErrFlag As Object)
		
		Dim RayRefX1 As Double
		Dim RayObjY1 As Double
		Dim RayRefY1 As Double
		Dim RayObjX1 As Double
		Dim RayObjZ1 As Double
		Dim RayObjYV As Double
		Dim RayObjZV As Double
		Dim RayObjXV As Double
		Dim RayRefYV As Double
		Dim RayRefXV As Double
		Dim j As Integer
		
		Dim XXX As Short
		Dim SSS As Short
		
		Dim HITFLG As Short
		Dim MemBuffRayY As Double
		Dim MemBuffRayX As Double
		Dim PPX As Double
		Dim PPY As Double
		
		Dim ObY As Double
		Dim ObX As Double
		Dim HEYT As Double
		
		Dim BB As Short
		
		Dim HH As Short
		Dim AstigMono As Short
		Dim WW As Double
		Dim WX As Double
		Dim WZ As Double
		Dim FFFY As Double
		Dim FFFX As Double
		
		RayObjY1 = RayObjY
		RayObjX1 = RayObjX
		RayRefY1 = RayRefY
		RayRefX1 = RayRefX
		
		iErrFlag = 0
		
		On Error GoTo ERRORJUMP
		
		For j = 1 To Msurf
			DataMemory(j, 1) = 1.0E+15
			DataMemory(j, 2) = 1.0E+15
			DataMemory(j, 3) = 1.0E+15
			
			DataMemory(j, 4) = 1.0E+15
			DataMemory(j, 5) = 1.0E+15
			DataMemory(j, 6) = 1.0E+15
			
			DataMemory(j, 7) = 1.0E+15
			DataMemory(j, 8) = 1.0E+15
		Next 
		'マウスポインタを待機中の形状に変更する
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		RayObjYV = RayObjY1
		RayObjXV = RayObjX1
		RayObjZV = 0
		
		RayObjYtemp = RayObjYV
		RayObjXtemp = RayObjXV
		
		
		RayRefYV = RayRefY1
		RayRefXV = RayRefX1
		
		
		WaveNbrV = 1
		ObY = RayObjYV * SCY0
		ObX = RayObjXV * SCY0
		HEYT = RayObjZV * SCY0
		
		
		' Unlike the wide routine, the pupil scale here is always SAY0, whatever the telecentric
		' setting or stop surface.
		If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
			PPY = RayRefYV * SAY0
			PPX = RayRefXV * SAY0
			BB = WaveNbrV
		End If
		RayInterFace = 1        ' IN GLASS
		
		Nstop = ASTOP
		BB = 1
		
		ICENT = 1
		HH = 0
		If ASTOP >= 1 Then HH = 1
		HITFLG = 1
		MemBuffRayY = 0.0#
		MemBuffRayX = 0.0#
		
		' ChiefRayError is the only failure check after the chief trace. A failure sets iErrFlag
		' to 1 and leaves ChiefMemory and ChiefCOY from the previous call.
		ChiefTrace_forOptimRay(RayObjY, iErrFlag, ObY, ObX, HEYT, BB, MemBuffRayY, MemBuffRayX, HITFLG)
		If ChiefRayError Then
			RayInterFace = tempRayInterFace         ' IN GLASS
			
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			iErrFlag = 1
			RayObjYV = RayObjY1
			RayObjXV = RayObjX1
			RayObjZV = RayObjZ1
			
			RayRefYV = RayRefY1
			RayRefXV = RayRefX1
			
			
			Exit Sub
		End If
		
		For SSS = 0 To 12
			ChiefMemory(SSS) = Ray(Msurf, SSS)
		Next SSS
		
		For XXX = 0 To Msurf
			ChiefCOY(XXX) = Ray(XXX, 1)
		Next 
		'週辺光線の計算 WIDE
		
		If AplanaticAiming = 1 And ObjNA > 0.1 Then
			' The same aplanatic interpolation as the wide routine: the pupil coordinate's sign
			' selects the upper or lower cosine span.
			AplanaticRef(ObY, ObX, HEYT, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
			
			If RayRefYV >= 0 Then
				WW = YcosCen + RayRefYV * (YcosUp - YcosCen)
			Else
				WW = YcosCen + RayRefYV * (YcosCen - YcosLo)
			End If
			If RayRefXV >= 0 Then
				WX = XcosCen + RayRefXV * (XcosUp - XcosCen)
			Else
				WX = XcosCen + RayRefXV * (XcosCen - XcosLo)
			End If
			WZ = System.Math.Sqrt(1.0# - (WW ^ 2 + WX ^ 2))
			If Th(0) + EntPupil < 0 Then WZ = -WZ
		End If
		'****************************
		RayInterFace = 0        ' IN GLASS
		
		
		
		Nstop = ASTOP
		BB = WaveNbrV
		HH = 1
		AstigMono = 1
		HITFLG = 1
		
		' This branch fills in PPY and PPX that the SAY0 step above left unset in the aplanatic
		' case.
		If AplanaticAiming = 1 And ObjNA > 0.1 Then
			PPY = (Th(0) + EntPupil) * WW / WZ + ObY
			FFFY = PPY
			If System.Math.Abs(FFFY) < 0.000001 Then
				FFFY = 0.0#
			End If
			PPX = (Th(0) + EntPupil) * WX / WZ + ObX
			FFFX = PPX
			If System.Math.Abs(FFFX) < 0.00001 Then
				FFFX = PPX + 0.00001
			End If
		End If
		'    +++++ Change 2.1. (in PlanoOff.Frm) +++++
		RayPupilY = PPY
		RayPupilX = PPX
		
		'*********************
		HH = 0
		AstigMono = 1
		CaObOffFlag = 1
		' Unlike the wide routine, this skew trace has no Q check and runs whenever the chief
		' trace succeeded.
		TSKEW_forOptim(BB, HH, ObY, ObX, HEYT, PPY, PPX, AstigMono, HITFLG)
		CaObOffFlag = 0
		RayObjYV = RayObjY1
		RayObjXV = RayObjX1
		RayObjZV = RayObjZ1
		
		RayRefYV = RayRefY1
		RayRefXV = RayRefX1
		
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
		
' Same recovery as the wide routine: iErrFlag becomes 1, CaObOffFlag is cleared and the cursor is
' reset.
ERRORJUMP: 
		
		RayObjYV = RayObjY1
		RayObjXV = RayObjX1
		RayObjZV = RayObjZ1
		
		RayRefYV = RayRefY1
		RayRefXV = RayRefX1
		
		CaObOffFlag = 0
		iErrFlag = 1
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
End Module
