' Finds, by tracing trial rays through TSKEWstop from the object point (FY, FX, FZ), the
' first-surface heights of the upper and lower rays that just pass the stop and of the ray that
' meets the stop at height zero, then projects them onto two planes. Each search scans a range set
' by surface 1's clear aperture and then bisects. After each trace it reads pass or fail from
' IERRAY(1) and the stop height from Ray(ASTOP, 1). The rim heights go to FY1U and FY1L and the
' centre height to FY1. IRTN is 0 only when all three searches converge. Shared values such as
' CLAP1Y, REFSES, CENINC and the Plane1 and Planee coordinates are changed as side effects.
Option Strict Off
Option Explicit On

Partial Module ComAnalysis
	
	
	Public Sub RAYCENstop(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef FY1U As Object, ByRef FY1L As Object, ByRef FY1 As Object, ByRef IRTN As Object, ByRef PrinFlag As Object)
		
		Dim CENLY(2), RayY, RayYC, RayLY, RayYStop, RayYtest As Double
		Dim FX1, FY1sv, FZ1 As Double
		Dim IFOBSTOP As Short
		Dim IRAY, IC, ICU, ICL, ISTART, NHALF, IERR, ICENT As Short
		Dim CENRNG As Double
		Dim DIRI As String
		Dim REFX, CENY As Double
		
		IC = CShort(PrinFlag)
		ICENT = 1
		' With ray aiming and the checked Th and Rn conditions, CLAP1Y becomes 1.1 and stays so in
		' later calls, widening the search range by 10%.
		If CLAP1Y = 1 Then
			If RayAiming = 1 And Math.Abs(DEFINI.Th(0) + DEFINI.Th(1)) < 0.00001 And Math.Abs(DEFINI.Rn(1, 1) - 1) < 0.00001 Then
				CLAP1Y = 1.1
			End If
			REFSES = DEFINI.Clap(1) * CLAP1Y
		Else
			REFSES = DEFINI.Clap(1) * CLAP1Y
		End If
		' The scan step is 1% of the range, e.g. REFSES = 10 gives CENINC = 0.1.
		CENINC = REFSES * 0.01
		
		' CENRNG, the stop limit passed to every trace, is PAY(ASTOP) only for real-NA tracing
		' without ray aiming; otherwise it is the stop's clear aperture.
		If RealNAFlag = 1 And RayAiming = 0 Then
			CENRNG = PAY(ASTOP)
		ElseIf RealNAFlag = 1 And RayAiming = 1 Then 
			CENRNG = DEFINI.Clap(ASTOP)
		Else
			CENRNG = DEFINI.Clap(ASTOP)
		End If
		
		' Pass 1 starts at +REFSES and steps down, pass 2 starts at -REFSES and steps up, each
		' looking for the first height whose trace passes.
		For ICU = 1 To 2
			If ICU = 1 Then
				CENLY(1) = REFSES
				CENLY(2) = REFSES
				CENY = REFSES
				RayY = - Math.Abs(CENINC)
			Else
				CENLY(1) = - REFSES
				CENLY(2) = - REFSES
				CENY = - REFSES
				RayY = Math.Abs(CENINC)
			End If
			
			For IRAY = 1 To NCENT
				IFOBSTOP = 0
				Call TSKEWstop(IW, ICENT, FY, FX, FZ, CENY, FX1, IFOBSTOP, CENRNG, IC)
				If IERRAY(1) = 0 Then GoTo line100
				' CENLY keeps the last failing height, e.g. if 10 and 9.9 fail and 9.8 passes,
				' line100 starts with CENLY = 9.9 and CENY = 9.8.
				CENLY(1) = CENY
				CENLY(2) = CENY
				CENY += RayY
			Next IRAY
			
			IRTN = 1
			Exit Sub
			
line100: 
			' CENLY(1) is the failing bound and CENLY(2) the passing bound; the search ends when a
			' passing height lies within CENEPS of the previous one. From 9.9 and 9.8 the next try
			' is 9.85. If the first trial at ±REFSES passes, the difference is zero and it ends at
			' once.
			ISTART = 1
			For IRAY = ISTART To NCENT
				If IERRAY(1) = 0 Then
					If Math.Abs(CENY - CENLY(2)) < CENEPS Then
						GoTo line200
					Else
						CENLY(2) = CENY
					End If
				Else
					CENLY(1) = CENY
				End If
				CENY = (CENLY(1) + CENLY(2)) / 2
				IFOBSTOP = 0
				Call TSKEWstop(IW, ICENT, FY, FX, FZ, CENY, FX1, IFOBSTOP, CENRNG, IC)
			Next IRAY
			
			IRTN = 1
			Exit Sub
			
		'********* The Plane1 and Planee coordinate ****************
line200: 
			If ICU = 1 Then
				FY1U = CENY
				'14.4 -> RealNA Tracing
				RimYUstp = Ray(ASTOP, 1)
				
				' For an on-axis object with real-NA tracing and ray aiming, NA comes from the
				' angle in Ray(Msurf-1, 4) scaled by PAIU/180: tan when |Th(0)| is at least 1e8,
				' sin otherwise.
				If (RealNAFlag = 1 And RayAiming = 1) And FY = 0# Then
					If Math.Abs(DEFINI.Th(0)) >= 100000000# Then
						RealNA = Math.Tan((Ray(DEFINI.Msurf - 1, 4) * PAIU) / 180#)
						RealNA = Math.Abs(RealNA)
						RealFNBY = 1 / (2 * RealNA)
					Else
						RealNA = Math.Sin((Ray(DEFINI.Msurf - 1, 4) * PAIU) / 180#)
						RealNA = Math.Abs(RealNA)
						RealFNBY = 1 / (2 * RealNA)
					End If
				End If
				'14.4 -> RealNA Tracing
				
			ElseIf ICU = 2 Then 
				FY1L = CENY
				'14.4 -> RealNA Tracing
				RimYLstp = Ray(ASTOP, 1)
			Else
				
			End If
		Next ICU
		
		' A trial at height 0 that passes and lands exactly at stop height 0 is taken directly as
		' the centre ray.
		IFOBSTOP = 0
		FY1sv = 0#
		Call TSKEWstop(IW, ICENT, FY, FX, FZ, FY1sv, FX1, IFOBSTOP, CENRNG, IC)
		REFX = Ray(ASTOP, 1)
		
		
		If IERRAY(1) = 0 And REFX = 0# Then
			GoTo line997
		End If
		' Otherwise the scan starts from the rim midpoint and steps up, then down, by one NCENT-th
		' of the rim span until the stop height changes sign from REFX.
		RayYC = (FY1U + FY1L) / 2#
		Call TSKEWstop(IW, ICENT, FY, FX, FZ, RayYC, FX1, IFOBSTOP, CENRNG, IC)
		REFX = Ray(ASTOP, 1)
		RayY = Math.Abs(FY1U - FY1L) / NCENT
		
		For IRAY = 1 To NCENT
			DIRI = "Plus"
			RayLY = RayYC + (IRAY - 1) * Math.Abs(RayY)
			If RayLY > REFSES Then Exit For
			Call TSKEWstop(IW, ICENT, FY, FX, FZ, RayLY, FX1, IFOBSTOP, CENRNG, IC)
			RayYtest = Ray(ASTOP, 1)
			If REFX * RayYtest < 0 Then GoTo line300
		Next IRAY
        For ICL = 1 To NCENT
            DIRI = "Minus"
            RayLY = RayYC - (ICL - 1) * Math.Abs(RayY)
            If RayLY < -REFSES Then Exit For
            Call TSKEWstop(IW, ICENT, FY, FX, FZ, RayLY, FX1, IFOBSTOP, CENRNG, IC)
			RayYtest = Ray(ASTOP, 1)
			If REFX * RayYtest < 0 Then GoTo line300
		Next ICL
		
		IRTN = 1
		Exit Sub
		
line300: 
		' Bisects between RayYC, same sign as REFX, and RayLY, opposite sign, until the stop
		' height is within CENEPS.
		For NHALF = 1 To NCENT
			FY1sv = (RayYC + RayLY) / 2#
			Call TSKEWstop(IW, ICENT, FY, FX, FZ, FY1sv, FX1, IFOBSTOP, CENRNG, IC)
			RayYStop = Ray(ASTOP, 1)
			If Math.Abs(RayYStop) < CENEPS Then GoTo line997
			If REFX * RayYStop > 0 Then
				RayYC = FY1sv
			Else
				RayLY = FY1sv
			End If
		Next NHALF
		
		IRTN = 1
		Exit Sub
		
line997: 
		FY1 = FY1sv
		IRTN = 0
		'*********************Plane1 coordinate ****************
		Call SAGZ(1, FY1U, FX1, FZ1, IERR)
		'FY = 0 -> Y = 0 for the object
		PlaneY1Up = ((FY1U - FY) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FY
		PlaneX1Up = ((FX1 - FX) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FX
		PlaneZ1Up = 0#
		Call SAGZ(1, FY1L, FX1, FZ1, IERR)
		'FY = 0 -> Y = 0 for the object
		PlaneY1Lo = ((FY1L - FY) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FY
		PlaneX1Lo = ((FX1 - FX) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FX
		PlaneZ1Lo = 0#
		Call SAGZ(1, FY1, FX1, FZ1, IERR)
		'FY = 0 -> Y = 0 for the object
		PlaneY1Ct = ((FY1 - FY) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FY
		PlaneX1Ct = ((FX1 - FX) * DEFINI.Th(0)) / (DEFINI.Th(0) + FZ1) + FX
		PlaneZ1Ct = 0#
        
		'********************** Planee coordinate ****************
		Call SAGZ(1, FY1U, FX1, FZ1, IERR)
        'FY = 0 -> Y = 0 for the object
		If Math.Abs(DEFINI.Th(0)) < 100000000# Then
			PlaneYeUp = ((FY1U - FY) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FY
			PlaneXeUp = ((FX1 - FX) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FX
			PlaneZeUp = 0#
		ElseIf Math.Abs(DEFINI.Th(0)) >= 100000000# Then 
			DEFINI.pai = PAIU
			CoefYa = (RayObjYtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefYb = - FY1U - CoefYa * FZ1
			PlaneYeUp = (CoefYa * (EntPupil - FZ1)) + FY1U
			CoefXa = (RayObjXtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefXb = - FX1 - CoefXa * FZ1
			PlaneXeUp = (CoefXa * (EntPupil - FZ1)) + FX1
			PlaneZeUp = 0#
		End If
		' SAYwide takes the upper height only for the on-axis object.
		If FY = 0.0 Then
			SAYwide = PlaneYeUp
		End If
		
		Call SAGZ(1, FY1L, FX1, FZ1, IERR)
		'FY = 0 -> Y = 0 for the object
		If Math.Abs(DEFINI.Th(0)) < 100000000# Then
			PlaneYeLo = ((FY1L - FY) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FY
			PlaneXeLo = ((FX1 - FX) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FX
			PlaneZeLo = 0#
		ElseIf Math.Abs(DEFINI.Th(0)) >= 100000000# Then 
			DEFINI.pai = PAIU
			CoefYa = (RayObjYtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefYb = - FY1L - CoefYa * FZ1
			PlaneYeLo = (CoefYa * (EntPupil - FZ1)) + FY1L
			CoefXa = (RayObjXtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefXb = - FX1 - CoefXa * FZ1
			PlaneXeLo = (CoefXa * (EntPupil - FZ1)) + FX1
			PlaneZeLo = 0#
		End If
		PlaneYeCt = (PlaneYeUp + PlaneYeLo) / 2#
		PlaneXeCt = (PlaneXeUp + PlaneXeLo) / 2#
		PlaneZeCt = 0#
		
		' The centre Planee point is then recomputed from FY1 with the same projection.
		Call SAGZ(1, FY1, FX1, FZ1, IERR)
		'FY = 0 -> Y = 0 for the object
		If Math.Abs(DEFINI.Th(0)) < 100000000# Then
			PlaneYeCt = ((FY1 - FY) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FY
			PlaneXeCt = ((FX1 - FX) * (DEFINI.Th(0) + EntPupil)) / (DEFINI.Th(0) + FZ1) + FX
			PlaneZeCt = 0#
		ElseIf Math.Abs(DEFINI.Th(0)) >= 100000000# Then 
			DEFINI.pai = PAIU
			CoefYa = (RayObjYtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefYb = - FY1 - CoefYa * FZ1
			PlaneYeCt = (CoefYa * (EntPupil - FZ1)) + FY1
			CoefXa = (RayObjXtemp * Math.Tan((DEFINI.pai * FANG) / 180))
			CoefXb = - FX1 - CoefXa * FZ1
			PlaneXeCt = (CoefXa * (EntPupil - FZ1)) + FX1
			PlaneZeCt = 0#
		End If
		
		
	End Sub
End Module
