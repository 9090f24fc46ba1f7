' Computes a geometric MTF for one object field point by tracing a grid of rays through the
' entrance pupil, storing each ray's image offset from the chief ray, and averaging cosine and
' sine terms of those offsets at each spatial frequency. GMTFAplanatic fills the per-wavelength
' arrays MtfRS, MtfRM, MtfRMC and MtfRMS, then combines them with the wave weights into MTFG and
' into the field slot MMTFG(iMTFfield). EvalMultiMTF walks field slots 1 to 5 and calls EvalSingle
' for each distinct field. State is shared through ComAnalysis and DEFINI; GMTFAplanatic saves and
' restores NpupilDev around its work.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	'******************************************************
	'  GMTFAplanatic
	'******************************************************
	Private Sub GMTFAplanatic(ByRef NoTransFlag As Short)
		Dim i, j As Short
		Dim m As Double
		Dim yi0, xj0 As Double
		Dim yi1, EPAMon As Double
		Dim yk0, zk0 As Double
		Dim RayCoshelp As Double
		Dim NpupilDev0 As Integer
		Dim NhalfDev As Short
		Dim wvNo As Short
		Dim I_Renamed As Short
		Dim J_Renamed As Short
		Dim k As Short
		Dim iTrace As Short
		Dim Ntskew As Short
		Dim s5, s6, Dy As Double
		Dim i1 As Short
		Dim dum As Double
		Dim Nstopy As Short
		Dim Nstopx As Short
		Dim tempFrq1 As Double
		Dim ObjBeamYSpacing, ObjBeamXSpacing As Double
		Dim PIE As Double
		Dim ObjYpos, ObjXpos, ObjZpos As Double
		
		' NoTransFlag becomes 1 only when some wavelength transmits no ray; the routine then
		' returns at once and leaves MTFG and MMTFG unchanged.
		NoTransFlag = 0
		PIE = 3.14159265358979
		NpupilDev0 = ComAnalysis.NpupilDev
		ComAnalysis.NpupilDev = ComAnalysis.NpupilDev
		' CShort rounds the half count; with NpupilDev = 20 the column loop runs 10 times. It
		' covers only the positive-x half of the pupil.
		NhalfDev = CShort(ComAnalysis.NpupilDev / 2)
		ComAnalysis.RayInterFace = 0
		If ComAnalysis.Language = "ENG" Then
			My.Forms.RoutG.Text = "Geometric MTF"
		Else
			My.Forms.RoutG.Text = "幾何光学的MTF"
		End If
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		ObjYpos = DEFINI.RayObjYV * ComAnalysis.SCY0
		ObjXpos = DEFINI.RayObjXV * ComAnalysis.SCY0
		ObjZpos = DEFINI.RayObjZV * ComAnalysis.SCY0
		DEFINI.Nstop = ComAnalysis.ASTOP
		wvNo = ComAnalysis.SPDwaveNbr
		k = 0
		iTrace = 1
		Ntskew = 0
		Dim ycosUp, ycosLo As Double
		Dim xcosUp, xcosLo As Double
		' yi0 is the pupil radius and xj0 the grid step, so NpupilDev steps span the diameter. For
		' example, yi0 = 5 and NpupilDev = 20 give xj0 = 0.5.
		If ComAnalysis.ASTOP = 0 Then
			yi0 = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
			xj0 = yi0 / (0.5 * ComAnalysis.NpupilDev)
		Else
			yi0 = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
			xj0 = yi0 / (0.5 * ComAnalysis.NpupilDev)
		End If
		' Aplanatic aiming is used only when the flag is 1 and ObjNA > 0.1. The grid is then
		' uniform in ray direction cosines between the Lo and Up limits, not in pupil position.
		' The same test guards every later use of these limits.
		If ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
			ycosLo = ComAnalysis.YcosLo
			ycosUp = ComAnalysis.YcosUp
			xcosLo = ComAnalysis.XcosLo
			xcosUp = ComAnalysis.XcosUp
			ObjBeamYSpacing = (ycosUp - ycosLo) / ComAnalysis.NpupilDev
			ObjBeamXSpacing = (xcosUp - xcosLo) / ComAnalysis.NpupilDev
		End If
		If ComAnalysis.SPDwaveNbr = 0 Then
			iwStart = 1
			iwEnd = DEFINI.Nwave
		Else
			iwStart = 1
			iwEnd = 1
		End If
		m = ComAnalysis.ImgNA
		'get  maximum cutoff frequency to change maximum frequncy
		ComAnalysis.iWaveCutOff = 1
		' Cutoff is 2·NA/λ, with WaveLen scaled by 0.001. For example, NA 0.25 and WaveLen 0.5
		' give 1000. Only a strictly larger value replaces the current one, so the shortest
		' wavelength wins, and ties keep the lower index.
		If ComAnalysis.SPDwaveNbr = 0 Then
			iwStart = 1
			iwEnd = DEFINI.Nwave
			Dim CutOffFrq0 As Double
			ComAnalysis.CutOffFrq = 0
			For I_Renamed = 1 To DEFINI.Nwave
				CutOffFrq0 = 2 * m / (ComAnalysis.WaveLen(I_Renamed) * 0.001)
				If CutOffFrq0 > ComAnalysis.CutOffFrq Then ComAnalysis.iWaveCutOff = I_Renamed : ComAnalysis.CutOffFrq = CutOffFrq0
			Next I_Renamed
		Else
			iwStart = 1
			iwEnd = 1
			ComAnalysis.iWaveCutOff = 1
			ComAnalysis.CutOffFrq = 2 * m / (ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001)
		End If
		For I_Renamed = iwStart To iwEnd
			ComAnalysis.DyMax(I_Renamed) = 0
			ComAnalysis.DxMax(I_Renamed) = 0
			k = 1
			'start for grid; each point of pupil movement
			J_Renamed = 0
			' A ray through pupil centre (0,0) is traced first for each wavelength.
			ComAnalysis.TSKEW(I_Renamed, k, ObjYpos, ObjXpos, ObjZpos, 0.0#, 0.0#, iTrace, Ntskew)
			If ComAnalysis.IERRAY(1) = 0 Then
				s5 = ComAnalysis.Ray(DEFINI.Msurf, 1) 'copy x.y data at selected surface
				s6 = ComAnalysis.Ray(DEFINI.Msurf, 2)
			Else
			End If
			Nstopy = 0
			Nstopx = 0
			' The start is half a step below -yi0, so rows sit at cell centres. With yi0 = 5 and
			' xj0 = 0.5, the start is -5.25, the first row is at -4.75 and the twentieth at +4.75.
			If (ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1) Then
				yi1 = -yi0 - (xj0 * 0.5)
			Else  'aplan
				' A direction cosine is turned into a pupil point by projecting over the distance
				' Th(0)+EntPupil: y = d·L/N + ObjYpos, where N = √(1−L²−M²). N takes the sign of
				' d, so d/N stays positive.
				yk0 = ycosLo - (ObjBeamYSpacing * 0.5)
				zk0 = -ObjBeamXSpacing * 0.5
				RayCoshelp = System.Math.Sqrt(1 - ((yk0 ^ 2) + (zk0 ^ 2)))
				If (DEFINI.Th(0) + ComAnalysis.EntPupil) < 0.0# Then RayCoshelp = -RayCoshelp
				yi1 = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * yk0 / RayCoshelp) + ObjYpos
				EPAMon = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * zk0 / RayCoshelp) + ObjXpos
			End If
			'start loop for each row within the pupil
			For i = 1 To ComAnalysis.NpupilDev
				If (ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1) Then
					yi1 = yi1 + xj0 'position increment from aiming ray
					' Each row restarts its x position so that the first column lands at +xj0/2.
					EPAMon = -xj0 * 0.5
				Else
					yk0 = yk0 + ObjBeamYSpacing
					zk0 = -ObjBeamXSpacing * 0.5
					RayCoshelp = System.Math.Sqrt(1 - ((yk0 ^ 2) + (zk0 ^ 2)))
					If (DEFINI.Th(0) + ComAnalysis.EntPupil) < 0.0# Then RayCoshelp = -RayCoshelp
					yi1 = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * yk0 / RayCoshelp) + ObjYpos
					EPAMon = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * zk0 / RayCoshelp) + ObjXpos
				End If
				For j = 1 To NhalfDev
					If (ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1) Then
						EPAMon = EPAMon + xj0
					Else
						zk0 = zk0 + ObjBeamXSpacing
						' The row stops once zk0 passes xcosUp, or once the cosines leave the unit
						' sphere, where N would not be real.
						If zk0 > xcosUp Then Exit For
						RayCoshelp = 1 - ((yk0 ^ 2) + (zk0 ^ 2))
						If RayCoshelp < 0 Then Exit For
						RayCoshelp = System.Math.Sqrt(RayCoshelp)
						If (DEFINI.Th(0) + ComAnalysis.EntPupil) < 0.0# Then RayCoshelp = -RayCoshelp
						yi1 = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * yk0 / RayCoshelp) + ObjYpos
						EPAMon = ((DEFINI.Th(0) + ComAnalysis.EntPupil) * zk0 / RayCoshelp) + ObjXpos
					End If
					' Only grid points within radius yi0 of the pupil axis are traced. In
					' aplanatic mode the coordinates include the object offset.
					Dy = System.Math.Sqrt((EPAMon * EPAMon) + (yi1 * yi1))
					If Dy <= yi0 Then
						' Nstopy counts points inside the circle, and Nstopx counts those traced
						' with IERRAY(1) = 0. Their ratio is the vignetting result. SpdMemory row
						' Nstopx stores pupil coordinates in columns 1–2, image offsets from the
						' chief ray in columns 3–4, OPD in column 5, and surface data in columns
						' 6–8.
						Nstopy = Nstopy + 1
						k = 1
						J_Renamed = 0
						ComAnalysis.TSKEW(I_Renamed, k, ObjYpos, ObjXpos, ObjZpos, yi1, EPAMon, iTrace, Ntskew)
						If ComAnalysis.IERRAY(1) = 0 Then
							Nstopx = Nstopx + 1
							ComAnalysis.SpdMemory(Nstopx, 0) = 0
							ComAnalysis.SpdMemory(Nstopx, 1) = yi1 'save coordinates at the pupil
							ComAnalysis.SpdMemory(Nstopx, 2) = EPAMon
							ComAnalysis.SpdMemory(Nstopx, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1) 'save intercept coordinates of reference sphere
							ComAnalysis.SpdMemory(Nstopx, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
							ComAnalysis.SpdMemory(Nstopx, 5) = ComAnalysis.OPDval
							ComAnalysis.SpdMemory(Nstopx, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
							ComAnalysis.SpdMemory(Nstopx, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
							ComAnalysis.SpdMemory(Nstopx, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
							If (System.Math.Abs(ComAnalysis.SpdMemory(Nstopx, 3)) > ComAnalysis.DyMax(I_Renamed)) Then ComAnalysis.DyMax(I_Renamed) = System.Math.Abs(ComAnalysis.SpdMemory(Nstopx, 3))
							If (System.Math.Abs(ComAnalysis.SpdMemory(Nstopx, 4)) > ComAnalysis.DxMax(I_Renamed)) Then ComAnalysis.DxMax(I_Renamed) = System.Math.Abs(ComAnalysis.SpdMemory(Nstopx, 4))
						Else
						End If
					End If
				Next j
			Next i
			'result of vignetting and nuber of series 
			ComAnalysis.Nspdi(I_Renamed) = Nstopy
			ComAnalysis.Nspdii(I_Renamed) = Nstopx
			' Later wavelengths are not processed once one fails.
			If Nstopx <= 0 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("No rays transmitted through whole system (Wavlength#" & CStr(I_Renamed) & ") ", MsgBoxStyle.OkOnly, DEFINI.AppName)
				Else
					MsgBox("透過光線がありません(波長番号 " & CStr(I_Renamed) & ") ", MsgBoxStyle.OkOnly, DEFINI.AppName)
				End If
				NoTransFlag = 1
				System.Windows.Forms.Cursor.Current = Cursors.Default
				FileClose(9)
				Exit Sub
			End If
			' Frequencies start at MTFfrqInterval and step by it, so an interval of 10 with 5
			' steps gives 10 to 50. Any frequency at or above the overall CutOffFrq is stored as
			' zero.
			Frequency = 0
			tempFrq1 = (2 * ComAnalysis.ImgNA) / (ComAnalysis.WaveLen(I_Renamed) * 0.001)
			For iFrq = 1 To ComAnalysis.MTFstepNbr
				Frequency = Frequency + ComAnalysis.MTFfrqInterval
				ComAnalysis.MtfFrequency(iFrq) = Frequency
				RSw = 0
				RS = 0
				RSC = 0
				RSS = 0
				RMC = 0
				RMS = 0
				RM = 0
				If Frequency >= ComAnalysis.CutOffFrq Then
					MtfRS(I_Renamed, iFrq) = 0
					MtfRM(I_Renamed, iFrq) = 0
				Else
					
					If ComAnalysis.Nspdii(I_Renamed) <= 0 Then
						Dim tempStr As String
						If ComAnalysis.Language = "ENG" Then
							tempStr = "No rays transmitted through whole system (Wavlength#" & CStr(I_Renamed) & ")"
						Else
							tempStr = "全系透過光線がありません（波長番号 " & CStr(I_Renamed) & ")"
						End If
						MsgBox(tempStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
					Else
						' Sagittal uses the x offsets (column 4) and meridional uses the y offsets
						' (column 3). Summing 2·cos and dividing by 2N is the plain mean. With all
						' offsets zero, RSC = RMC = 1 and RMS = 0. An offset of 0.001 at frequency
						' 100 contributes cos(0.2π) ≈ 0.809.
						For i1 = 1 To ComAnalysis.Nspdii(I_Renamed)
							RSC = RSC + (2 * System.Math.Cos(2 * PIE * Frequency * ComAnalysis.SpdMemory(i1, 4)))
							RMC = RMC + (2 * System.Math.Cos(2 * PIE * Frequency * ComAnalysis.SpdMemory(i1, 3)))
							RMS = RMS + (2 * System.Math.Sin(2 * PIE * Frequency * ComAnalysis.SpdMemory(i1, 3)))
						Next i1
						RSC = RSC / (ComAnalysis.Nspdii(I_Renamed) * 2.0#)
						RMC = RMC / (ComAnalysis.Nspdii(I_Renamed) * 2.0#)
						RMS = RMS / (ComAnalysis.Nspdii(I_Renamed) * 2.0#)
					End If
					
					' Each raw value goes through AdjustMTF, with mode 0 for sagittal and 1 for
					' the meridional terms. The result comes back in dum.
					RS = RSC
					AdjustMTF(I_Renamed, Frequency, RS, dum, 0, "G")
					RS = dum
					MtfRS(I_Renamed, iFrq) = RS
					AdjustMTF(I_Renamed, Frequency, RMC, dum, 1, "G")
					MtfRMC(I_Renamed, iFrq) = dum
					AdjustMTF(I_Renamed, Frequency, RMS, dum, 1, "G")
					MtfRMS(I_Renamed, iFrq) = dum
					
					' RM is built from the unadjusted RMC and RMS. The adjusted values are kept
					' only in MtfRMC and MtfRMS.
					RM = System.Math.Sqrt(RMC * RMC + RMS * RMS) 'calculate Modulation Transfer Function
					AdjustMTF(I_Renamed, Frequency, RM, dum, 1, "G")
					RM = dum
					MtfRM(I_Renamed, iFrq) = RM
				End If
			Next iFrq
		Next I_Renamed
		'Calculate summing up Weight function
		TotalWgt = 0
		For I_Renamed = iwStart To iwEnd
			TotalWgt = TotalWgt + ComAnalysis.WaveWgt(I_Renamed)
		Next I_Renamed
		
		Dim wFrac, GrandMtfRM, avrRMC, avrRMS, avrRS, GrandMtfRSave As Double
		
		' Index 0 is zero frequency, fixed at 1. Row 1 is meridional and row 2 is sagittal.
		ComAnalysis.MtfFrequency(0) = 0
		ComAnalysis.MTFG(1, 0) = 1
		ComAnalysis.MTFG(2, 0) = 1
		ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 1, 0) = ComAnalysis.MTFG(1, 0)
		ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 2, 0) = ComAnalysis.MTFG(2, 0)
		GrandMtfRM = 0
		GrandMtfRSave = 0
		For iFrq = 1 To ComAnalysis.MTFstepNbr
			ComAnalysis.MTFG(1, iFrq) = 0
			ComAnalysis.MTFG(2, iFrq) = 0
			avrRMC = 0
			avrRMS = 0
			avrRS = 0
			For I_Renamed = iwStart To iwEnd
				' Weights are normalised by their total, so the result is a weighted average over
				' the active wavelengths.
				wFrac = ComAnalysis.WaveWgt(I_Renamed) / TotalWgt
				ComAnalysis.MTFG(1, iFrq) = ComAnalysis.MTFG(1, iFrq) + MtfRM(I_Renamed, iFrq) * wFrac
				ComAnalysis.MTFG(2, iFrq) = ComAnalysis.MTFG(2, iFrq) + MtfRS(I_Renamed, iFrq) * wFrac
				avrRMC = avrRMC + MtfRMC(I_Renamed, iFrq) * wFrac
				avrRMS = avrRMS + MtfRMS(I_Renamed, iFrq) * wFrac
				avrRS = avrRS + MtfRS(I_Renamed, iFrq) * wFrac
			Next I_Renamed
			' With several wavelengths, meridional is replaced by the modulus of the averaged
			' cosine and sine. For two equal weights, (0.6, 0.3) and (0.6, −0.3) give 0.6, not the
			' 0.67 that averaging the moduli would give.
			If iwEnd > 1 Then
				GrandMtfRSave = avrRS
				GrandMtfRM = System.Math.Sqrt(avrRMC * avrRMC + avrRMS * avrRMS)
				ComAnalysis.MTFG(1, iFrq) = GrandMtfRM
				ComAnalysis.MTFG(2, iFrq) = GrandMtfRSave
			End If
			' For an on-axis object with TADexist = 0, meridional is set equal to sagittal.
			If DEFINI.TADexist = 0 And DEFINI.RayObjYV = 0 Then ComAnalysis.MTFG(1, iFrq) = ComAnalysis.MTFG(2, iFrq)
			ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 1, iFrq) = ComAnalysis.MTFG(1, iFrq)
			ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 2, iFrq) = ComAnalysis.MTFG(2, iFrq)
		Next iFrq
		System.Windows.Forms.Cursor.Current = Cursors.Default
		ComAnalysis.RayInterFace = 4
		' This restores the value saved at entry.
		ComAnalysis.NpupilDev = NpupilDev0
	End Sub

	''' <summary>
	''' Field slots 1 to 5 are evaluated in order, with iMTFfield telling the called routines which
	''' slot to fill.
	''' </summary>
	Private Sub EvalMultiMTF()
		Dim I, J_Renamed As Short
		ComAnalysis.EvalInterFace = 7 ' do not change this.
		ComAnalysis.RayInterFace = 7
		ComAnalysis.iMTFfield = 1
		Do 
			' Each slot's type and its 22 curve points (0..21) are cleared first. A slot whose
			' MTFObj repeats an earlier slot is skipped and keeps type 0 and zero curves.
			ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 0
			For J_Renamed = 0 To 21
				ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 1, J_Renamed) = 0
				ComAnalysis.MMTFG(ComAnalysis.iMTFfield, 2, J_Renamed) = 0
			Next J_Renamed
			If ComAnalysis.iMTFfield > 1 Then
				For I = 1 To ComAnalysis.iMTFfield - 1
					If ComAnalysis.MTFObj(I) = ComAnalysis.MTFObj(ComAnalysis.iMTFfield) Then GoTo lbl2
				Next 
			End If
			' EvalSingle first runs with type 2. If the type is not negative afterwards and
			' iCheckOPD has become 1, it runs again with type 1.
			ComAnalysis.iCheckOPD = 2
			ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 2
			EvalSingle()
			If ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) < 0 Then
			Else
				If ComAnalysis.iCheckOPD = 1 Then
					ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1
					EvalSingle()
					If ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) < 0 Then GoTo lbl2
				Else
				End If
			End If
lbl2: 
			ComAnalysis.iMTFfield = ComAnalysis.iMTFfield + 1
		Loop While ComAnalysis.iMTFfield <= 5
		System.Windows.Forms.Cursor.Current = Cursors.Default
	End Sub
End Class
