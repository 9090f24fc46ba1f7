Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis

	'************************************************************
	'***  Paraxial ray trace for a skew meridional ray      *****
	'************************************************************

	Public Sub SKEWEP(ByRef IW As Object, ByRef ISSI As Object, ByRef A1 As Object, ByRef b1 As Object, ByRef C1 As Object, ByRef X1 As Object, ByRef Y1 As Object, ByRef Z1 As Object, ByRef DN0 As Object, ByRef DM0 As Object, ByRef DL0 As Object, ByRef A2 As Object, ByRef b2 As Object, ByRef C2 As Object, ByRef X2 As Object, ByRef Y2 As Object, ByRef Z2 As Object, ByRef IER As Object)

		Dim DL1, XL1, YL1, ZL1, AN01, AN11 As Double
		Dim AOI, FAC, DMG, U1, V1, W1, P, Q, QR, SQR As Double
		Dim dist, T, TL, RAD As Double
		'********************************************************
		Dim G As String
		Dim REDERR, AOLD, RNW, RN1 As Double
		Dim ITMAX, IREV, IW1, ILOOP As Short

		X2 = 0.0#
		Y2 = 0.0#
		Z2 = 0.0#
		ITMAX = 20
		REDERR = 0.000001D
		AOLD = PAIU
		G = "REFL  "
		IREV = 0
		IW1 = 0

		IER = 0
		'     copy the refractive index
		RNW = Rn(IW1, CInt(IW))
		RN1 = Rn(IW1, CInt(IW))

		If (IW1 = MSurf) Then
			RN1 = RNW
		End If

		SQR = X1 * X1 + Y1 * Y1
		If (SQR < 0.00000001D) Then
		ElseIf (Conic(IW1 + 1) <> 0.0#) Or (ASPV(IW1 + 1, 1) <> 0.0#) Or (ASPV(IW1 + 1, 2) <> 0.0#) Or (ASPV(IW1 + 1, 3) <> 0.0#) Or (ASPV(IW1 + 1, 4) <> 0.0#) Then
			GoTo xlatax
		End If

		If (RNW = RN1) Then
			A2 = A1
			b2 = b1
			C2 = C1
			GoTo loop115
		End If
		'******************** check if surface is a plane *************************
		If (cv(IW1 + 1) = 0.0#) Then
			If (GTP(IW1 + 1) = G) Then
				A2 = A1
				b2 = b1
				' A plane mirror reverses only the axial cosine.
				C2 = -C1
				GoTo loop115
			End If
			RNW = Math.Abs(RNW)
			RN1 = Math.Abs(RN1)
			' Across a plane the tangential cosines scale by n/n'. QR <= 0 leaves no transmitted
			' ray.
			QR = RN1 * RN1 - RNW * RNW * (A1 * A1 + b1 * b1)
			If (QR <= 0.0#) Then
				GoTo xerror3
			End If
			A2 = A1 * RNW / RN1
			b2 = b1 * RNW / RN1
			C2 = Math.Sqrt(QR) / RN1
			GoTo NOIT
		End If

		'Now carry out the iteration to find the intersection point of
		'          a skew ray with an aspheric surface.

		AN01 = A1
		AN11 = b1
		W1 = C1
		If (GTP(IW1 + 1) = G) Then
			AN01 = -A1
			AN11 = -b1
			W1 = -C1
		End If
		DL1 = (-X1 * AN01 - Y1 * AN11) * cv(IW1 + 1) + (1.0# - Z1 * cv(IW1 + 1)) * W1
		FAC = RN1 * RN1 - RNW * RNW + RNW * DL1 * (RNW * DL1)
		If (FAC < 0.0#) Then
			GoTo xerror3
		End If
		FAC = (-RNW * DL1 + Math.Sqrt(FAC)) * cv(IW1 + 1)
		'******************* Now the aspheric component *************************
		'        calculate the components of the normal at the point of intersection

		A2 = (RNW * AN01 - X1 * FAC) / RN1
		b2 = (RNW * AN11 - Y1 * FAC) / RN1
		C2 = (RNW * W1 + (1.0# / cv(IW1 + 1) - Z1) * FAC) / RN1
NOIT:
		GoTo loop115
xlatax:
		'        find the intersection of the skew ray with a high-order AS surface

		XL1 = X1
		YL1 = Y1
		ZL1 = Z1
		AN01 = A1
		AN11 = b1
		W1 = C1
		' The direction is reversed so the iteration always steps with a non-negative axial
		' cosine.
		If (C1 < 0.0#) Then
			AN01 = -A1
			AN11 = -b1
			W1 = -C1
		End If
		'
		Dim J As Short
		For J = 1 To ITMAX

			P = YL1 * YL1 + XL1 * XL1
			DL0 = 1.0# - (Conic(IW1 + 1) + 1.0#) * cv(IW1 + 1) * cv(IW1 + 1) * P
			' A negative root means the ray height lies beyond the conic's extent, so no
			' intersection point exists.
			If (DL0 < 0.0#) Then
				GoTo xerror2
			End If
			DL0 = Math.Sqrt(DL0)
			' This is the conic sag c*r^2/(1+sqrt(1-(k+1)c^2r^2)). For example, c = 0.1, k = 0 and
			' r^2 = 25 give DL0 = 0.866 and sag = 2.5/1.866 = 1.34.
			AOI = cv(IW1 + 1) * P / (1.0# + DL0)
			DMG = 0.0#

			If (IASPV(IW1 + 1) = 0) Then
			Else

				U1 = P
				Dim K As Short
				For K = 1 To 4
					DMG = DMG + 2.0# * (K + 1) * ASPV(IW1 + 1, K) * DL0 * U1
					U1 = U1 * P
					AOI = AOI + ASPV(IW1 + 1, K) * U1
				Next K
			End If
			'
			'     new coefficients M,N,L in the AS surface
			'
			DM0 = -YL1 * (cv(IW1 + 1) + DMG)
			DN0 = -XL1 * (cv(IW1 + 1) + DMG)
			U1 = AN01 * DN0 + AN11 * DM0 + W1 * DL0
			' V1 is the step along the ray that moves z onto the sag. It is scaled by the normal's
			' z part over the normal dotted with the direction.
			V1 = DL0 * (AOI - ZL1) / U1
			XL1 = V1 * AN01 + XL1
			YL1 = V1 * AN11 + YL1
			ZL1 = V1 * W1 + ZL1
			' Iteration stops when the surface sag AOI agrees with the ray's z to within REDERR
			' (1e-6). After ITMAX (20) tries without that, IER is 2.
			If (Math.Abs(AOI - ZL1) < REDERR) Then
				GoTo xconver
			End If
		Next J
		GoTo xerror2
xconver:
		'     converged after J iterations to give the point on the surface
		Y1 = YL1
		X1 = XL1
		Z1 = ZL1
		Q = DM0 * DM0 + DN0 * DN0 + DL0 * DL0
		DMG = RNW / RN1
		P = DMG * DMG
		' This is Snell's law in vector form with mu = n/n'. QR < 0 means no transmitted ray
		' (total internal reflection), which returns IER 4.
		QR = Q * (1.0# - P) + P * U1 * U1
		If (QR < 0.0#) Then
			GoTo xerror3
		End If
		SQR = Math.Sqrt(QR)
		T = (SQR - DMG * U1) / Q
		A2 = DMG * AN01 + T * DN0
		b2 = DMG * AN11 + T * DM0
		C2 = DMG * W1 + T * DL0
		'     the next conditional statement makes the normal face the incident ray
		'     for a reflecting surface
		If (C1 > 0.0#) And (GTP(IW1 + 1) = G) Then
			A2 = -A2
			b2 = -b2
			C2 = -C2
		End If
		If (C1 < 0.0#) And (GTP(IW1 + 1) <> G) Then
			A2 = -A2
			b2 = -b2
			C2 = -C2
		End If
		If (IREV >= 2) Then
			ILOOP = 5
		End If
loop115:
		If (IW1 = MSurf) Then
			X2 = X1
			Y2 = Y1
			Z2 = Z1
			GoTo xpupil
		End If
		XL1 = X1
		YL1 = Y1
		ZL1 = Z1 + EntPupil
		dist = ZL1
		DMG = A2
		AN11 = b2
		AN01 = C2
		If (ITilt(IW1 + 1)) <> 0 Then
		Else
			YL1 = Y1 - DEC(IW1 + 1, 1)
			XL1 = X1 - DEC(IW1 + 1, 2)
		End If
		' If this surface is tilted, transform coordinates and co-sines
		'

		If (ITilt(IW1 + 1)) <> 0 Then
			CTILT((IW1 + 1), A2, b2, C2, X1, Y1, ZL1, DMG, AN11, AN01, XL1, YL1, dist)
		End If
		' The direction is forced forward along z so the intersection parameter is measured the
		' same way for either sign.
		If (AN01 >= 0.0#) Then
			QR = AN11
			P = DMG
			SQR = AN01
		Else
			QR = -AN11
			P = -DMG
			SQR = -AN01
		End If
		'
		'     this deals with plane surface case
		'
		If (cv(IW1 + 1) <> 0.0#) Then
			GoTo xasag
		End If
xplane:
		TL = 0.0#
		' A ray parallel to the plane keeps TL at 0, so it stays at its start point.
		If (SQR <> 0.0#) Then
			TL = -dist / SQR
		End If
		X2 = XL1 + P * TL
		Y2 = YL1 + QR * TL
		Z2 = 0.0#
		GoTo xpupil
xasag:
		RAD = 1.0# / cv(IW1 + 1)
		W1 = -XL1 * P - YL1 * QR - (dist - RAD) * SQR
		FAC = -XL1 * XL1 - YL1 * YL1 - (dist * dist - 2.0# * RAD * dist) + W1 * W1

		If (FAC < 0.0#) Then
			' A missed sphere falls back to the plane intersection only for conic surfaces.
			' Otherwise IER is 1.
			If (Conic(IW1 + 1) <> 0.0#) Then
				GoTo xplane
			End If
		Else
			FAC = Math.Sqrt(FAC)

			If (RAD < 0.0#) Then
				FAC = -FAC
			End If
			T = W1 - FAC
			X2 = XL1 + P * T
			Y2 = YL1 + QR * T
			Z2 = dist + SQR * T
			If (X2 = 0.0#) And (Y2 = 0.0#) Then
				Z2 = 0.0#
			End If
			GoTo xpupil
		End If
		IER = 1
		GoTo xpupil
xerror2:
		'
		'     failed to converge after ITMAX iterations
		'     Max number of iteration exceeded
		'
		IER = 2
		GoTo xpupil
xerror3:
		'
		'     problems determining A2,B2,C2
		'
		IER = 4
xpupil:
		'error check (could be pushed out into calling module)
		If (C2 > 1) Then
			C2 = 1
		End If

		If (C2 < -1) Then
			C2 = -1
		End If
	End Sub
End Module
