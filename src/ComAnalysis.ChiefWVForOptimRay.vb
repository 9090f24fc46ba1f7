' Finds the chief ray for a field point and stores its data in module-level state. When a stop
' surface is set and the entrance side is not telecentric, an iterative search finds the ray
' through the stop centre, then stores the exit direction cosines and rim heights and traces a
' sagittal ray. Otherwise it traces a skew ray and computes distortion, and, when plotting is on,
' traces two slightly offset rays to estimate tangential and sagittal focus shifts.
Option Strict Off
Option Explicit On
Partial Module ComAnalysis

	Sub ChiefWV_forOptimRay(ByRef Y0 As Object, ByRef X0 As Object, ByRef Z0 As Object, ByRef NW As Object, ByRef Y1 As Object, ByRef X1 As Object, ByRef PrinFlag As Object)
		'入射瞳面の絞り中心の逆追跡（軸上がないときは第1物体光線高と実視界から計算）
		Dim PAI, Y, X, Z, YS, XS, Y1S, X1S, Y1SI, X1SI As Double
		Dim YU1U, YU1S, RLI, RMI, PCYI As Double
		Dim YIMGM, XIMGM, UMS, UPS, UMU, UPU As Double
		Dim PCYS, YC1S, PCYU, YC1U As Double
		Dim Icheckstop, Iplot, NW1, GI, Ierror, ERRER, KKK, Iwave As Short
		Dim Errchk As String

		PAI = PAIU
		' Cleared first so an earlier failure is not reported for this ray.
		ChiefRayError = 0 '2015.09.15
		RayInterFace = 1
		Icheckstop = 0
		OPDcalFlag = 0
		Iplot = CShort(PrinFlag)

		Y = Y0
		X = X0
		Z = Z0
		NW1 = CShort(NW)
		Y1S = Y1
		X1S = X1

		If ASTOP >= 1 And IncidentTelecen = 0 Then
			YS = Y
			XS = 0
			X1SI = 0
			RAYCENstop(NW1, YS, XS, Z, YU1U, YU1S, Y1S, GI, Iplot)

			' A nonzero GI from the search means it did not converge, and error code 10 is
			' recorded.
			If GI <> 0 Then
				ERRER = 10
				Icheckstop = 1
				ChiefRayError = 10
				If ChiefErrMessageDispFlag <> 1 Then
					If Not (OptimizeCom.IoptimState = 3) And Not (MsgEraceState = 1) Then
						If Language = "ENG" Then
							Errchk = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"
						Else
							Errchk = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace1)"
						End If
						MsgBox((Errchk), MsgBoxStyle.OkOnly, DEFINI.AppName)
					End If
				End If
			Else
				Y1SI = Y1S
				ChiefEntM = Ray(0, 12)
				ChiefExitL = Ray(Msurf - 1, 10)
				ChiefExitK = Ray(Msurf - 1, 11)
				ChiefExitM = Ray(Msurf - 1, 12)
				Chief1 = Y1S
				RimYU1 = YU1U
				RimYL1 = YU1S
				RAYsagittal(NW1, YS, XS, Z, RLI, RMI, Y1S, GI, Iplot)
				RimXU1 = RLI
			End If
		Else
			Y1 = Y1SI
			X1 = X1SI
			TSKEW(NW1, Ierror, Y, X, Z, Y1SI, X1SI, GI, Iplot)

			'ＤＩＳＴの計算
			DIST = 0
			PCYI = PCY(Msurf) + DefocusZ * PUCY(Msurf - 1)
			' Percent deviation of the real image height from the paraxial height scaled by Y0;
			' for example, a real height of 10.2 against a paraxial 10 gives 2.
			If Y0 <> 0.0 Then DIST = (Ray(Msurf, 1) - PCYI * (Y0) / PCY(0)) / (PCYI * (Y0) / PCY(0)) * 100.0

			If RayInterFace <> 1 Then Exit Sub
			If Iplot = 0 Then Exit Sub

			'２つの光線を追跡
			KKK = 0
			YIMGM = Ray(Msurf, 1)
			XIMGM = Ray(Msurf, 2)
			UMS = Math.Tan(Ray(Msurf, 4) * PAI / 180.0)
			UMU = Math.Tan(Ray(Msurf, 5) * PAI / 180.0)

			GI = 0
			OPDcalFlag = 0
			TFSSFS = 0
			TSKEW(NW1, Ierror, Y, X, Z, (Y1SI + (0.000001)), X1SI, GI, Iplot)
			yIMG = Ray(Msurf, 1)
			UPS = Math.Tan(Ray(Msurf, 4) * PAI / 180.0)
			TFS = 0
			If UPS <> UMS Then
				' Finite difference of image-height change over slope change for the ray offset by
				' 0.000001; for example, 0.00002 over 0.00001 gives -2.
				TFS = -(yIMG - YIMGM) / (UPS - UMS)
			End If
			TSKEW(NW1, Ierror, Y, X, Z, Y1SI, (X1SI + (0.000001)), GI, Iplot)
			xIMG = Ray(Msurf, 2)
			UPU = Math.Tan(Ray(Msurf, 5) * PAI / 180.0)
			SFS = 0
			If UPU <> UMU Then
				SFS = -(xIMG - XIMGM) / (UPU - UMU)
			End If
			' Restores the unperturbed chief-ray image point after the offset traces overwrote it.
			yIMG = YIMGM
			xIMG = XIMGM
			TFSSFS = 1

			If EvalMode = 1 Then
				PCYS = 0
				' A shift below 0.01 in magnitude leaves the value at zero instead of dividing by
				' it.
				If Math.Abs(TFS) >= 0.01 Then
					PCYS = -1000 / TFS
				End If
				PCYU = 0
				If Math.Abs(SFS) >= 0.01 Then
					PCYU = -1000 / SFS
				End If

				PCYS = -PCYS
				PCYU = -PCYU
				For Iwave = 2 To Nwave
					GI = 0
					PRAYT(NW1, KKK, Ierror, Y, X, Z, Y1SI, X1SI, GI)

					If Math.Abs(TFS) >= 0.01 Then
						YC1S = -1000 / TFS + PCYS
					End If
					If Math.Abs(SFS) >= 0.01 Then
						YC1U = -1000 / SFS + PCYU
					End If
				Next Iwave
			End If
		End If
	End Sub
End Module
