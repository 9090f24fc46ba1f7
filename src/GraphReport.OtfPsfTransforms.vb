' Turns a pupil wavefront map into an image-plane point spread grid and then into MTF values, by
' two routes that share the ComAnalysis arrays. In the FFT route, Exe_FFT2forPSF transforms
' WaveMap with AmpMap into an intensity grid in PointSpread. Exe_FFT2forOTF then transforms that
' grid into a centred DMTF scaled to 1 at its centre, and FFT_MTFa reads centre-line cuts of DMTF.
' In the direct route, Exe_DirectPSF sums pupil phasors for each image pixel into PointSpreadTemp,
' and Exe_DirectOTF integrates that grid against cosines and sines at each MTF frequency. Each
' routine adds a WaveWgt(iWave)/TotalWgt share into running totals across wavelengths.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	'==========================================================================
	'==========================================================================
	Private Sub Exe_FFT2forOTF(ByRef iWave As Object)
		'--------------------------------------------------------------------------
		'  FFTS for DMTF
		'--------------------------------------------------------------------------   
		Dim Re, Rei, Rew As Double
		Dim i, j As Short
		' Both the centred outputs and the unshifted T buffers are sized NfftGrid by NfftGrid;
		' ReDim without Preserve discards whatever a previous call left in them.
		ReDim ComAnalysis.DMTF(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid) ' OTF
		ReDim ComAnalysis.DPTF(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid) ' PSF
		ReDim ComAnalysis.DMTFcos(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		ReDim ComAnalysis.DMTFsin(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		ReDim ComAnalysis.DMTFcosT(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		ReDim ComAnalysis.DMTFsinT(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Dim pi As Double = 3.14159265358979
		'--------------------------------------------
		'   FFT2D algorism
		'--------------------------------------------------------------------------
		ComAnalysis.TotalIntensity = 0
		' TotalIntensity must be summed before the transform, because the loop below replaces
		' PointSpread with the transform modulus.
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpread(i, j)
			Next j
		Next i
		' The returned array has twice the rows: rows 1..N hold the real part and rows N+1..2N the
		' imaginary part of the same frequency cell, as the indexing below reads it.
		ComAnalysis.PointTemp = FFTs.FFT2D_forOTF(ComAnalysis.PointSpread)
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				Re = ComAnalysis.PointTemp(i, j)
				Rei = ComAnalysis.PointTemp(ComAnalysis.NfftGrid + i, j)
				Rew = Re * Re + Rei * Rei
				ComAnalysis.DMTFcosT(i, j) = ComAnalysis.PointTemp(i, j) 'cos
				ComAnalysis.DMTFsinT(i, j) = ComAnalysis.PointTemp(ComAnalysis.NfftGrid + i, j) 'sin
				' From here on PointSpread holds sqrt(Re²+Im²) per frequency cell, and the
				' intensity image it held is gone.
				ComAnalysis.PointSpread(i, j) = System.Math.Sqrt(Rew) ' MTF OTF 
			Next j
		Next i
		'-----------------------
		'   Total weight =100 %
		'----------------------
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				' Scales the modulus by the pre-transform intensity sum; a grid summing to zero
				' gives non-finite values here.
				ComAnalysis.PointSpread(i, j) = ComAnalysis.PointSpread(i, j) / ComAnalysis.TotalIntensity
			Next j
		Next i
		Dim NS, iNS, jNS As Short
		Dim Rfactor As Double
		'------------ MTF ----------
		NS = ComAnalysis.NfftGrid
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				' Swaps halves so the zero-frequency term moves to the middle: with NS = 64, i = 1
				' reads from 33 and i = 33 reads from 1, so DMTF(33,33) receives the unshifted
				' (1,1) term.
				iNS = (i + NS / 2 - 1) Mod NS + 1 ' center move
				jNS = (j + NS / 2 - 1) Mod NS + 1
				ComAnalysis.DMTF(i, j) = ComAnalysis.PointSpread(iNS, jNS)
				ComAnalysis.DMTFcos(i, j) = ComAnalysis.DMTFcosT(iNS, jNS) 'cos
				ComAnalysis.DMTFsin(i, j) = ComAnalysis.DMTFsinT(iNS, jNS) 'sin
			Next j
		Next i
		'--------------------------------------
		'  MTF  center=1
		'-------------------------------------
		Rfactor = ComAnalysis.DMTF(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1)
		' Dividing by the centre value makes DMTF exactly 1 at (NfftGrid2+1, NfftGrid2+1), the
		' shifted zero-frequency cell when NfftGrid2 is half of NfftGrid. DMTFcos and DMTFsin are
		' not rescaled, so FFT_MTFa divides them by their own centre value.
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				ComAnalysis.DMTF(i, j) = ComAnalysis.DMTF(i, j) / Rfactor
			Next j
		Next i
		Exit Sub
	End Sub
	'==========================================================================
	Private Sub Exe_FFT2forPSF(ByRef iWave As Object)
		'--------------------------------------------------------------------------
		'   Algorism for  Huygen's principle 
		'   OTF <- PSF <- F(WaveMap) with WaveMap2D FFT 
		'--------------------------------------------------------------------------
		Dim EAP_THICK As Double
		Dim i, j, I1 As Integer
		Dim WaveMapR(,) As Object
		' WaveMapR keeps the real wavefront while the reference pass transforms a zeroed map.
		ReDim WaveMapR(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				' A nonzero AberrationFree runs the reference pass, setting phase to zero so the
				' transform gives the pattern of AmpMap alone. Otherwise WaveMap is rescaled in
				' place by 2π/(WaveLen(iWave)·0.001), turning path difference into phase, and
				' stays rescaled after this call.
				If ComAnalysis.AberrationFree <> 0 Then
					WaveMapR(i, j) = WaveMap(i, j)
					WaveMap(i, j) = 0.0#
				Else
					WaveMap(i, j) = WaveMap(i, j) * 2 * LibSpline.Pi() / (ComAnalysis.WaveLen(iWave) * 0.001)
				End If
			Next j
		Next i
		' Same result layout as in Exe_FFT2forOTF: the real part is in rows 1..N and the imaginary
		' part in rows N+1..2N.
		ComAnalysis.PointTemp = FFTs.FFT2D(WaveMap, AmpMap)
		' Only the value 1 restores the saved map.
		If ComAnalysis.AberrationFree = 1 Then
			For i = 1 To ComAnalysis.NfftGrid
				For j = 1 To ComAnalysis.NfftGrid
					WaveMap(i, j) = WaveMapR(i, j)
				Next j
			Next i
		End If
		' The image grid is one cell smaller than the FFT grid: with NfftGrid = 64, NimgGrid = 63
		' and NimgGrid2 = Round(31) = 31, so index 32 is the middle cell.
		ComAnalysis.NimgGrid = ComAnalysis.NfftGrid - 1
		ComAnalysis.NimgGrid2 = System.Math.Round(((ComAnalysis.NimgGrid - 1) / 2))
		' With no IntensityPatch, the pixel pitch follows from WaveLen(iWaveCutOff)·0.001·FNBY
		' scaled by NpupilDev/NfftGrid. Otherwise IntensityPatch is spread over NimgGrid−1 gaps,
		' so the grid spans exactly IntensityPatch.
		If ComAnalysis.IntensityPatch = 0 Then
			ComAnalysis.PatchDel = ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001 * ComAnalysis.FNBY * (ComAnalysis.NpupilDev / ComAnalysis.NfftGrid)
		Else
			ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / (ComAnalysis.NimgGrid - 1)
		End If
		ComAnalysis.PatchHalfInt = ComAnalysis.PatchDel * ComAnalysis.NimgGrid2
		' WorkY runs downward from +PatchHalfInt, offset by YshiftRSPH, and WorkX runs upward from
		' −PatchHalfInt; with NimgGrid2 = 31, WorkX(32) = 0.
		For i = 1 To ComAnalysis.NimgGrid
			WorkY(i) = ComAnalysis.PatchHalfInt - (i - 1) * ComAnalysis.PatchDel + ComAnalysis.YshiftRSPH
		Next i
		For j = 1 To ComAnalysis.NimgGrid
			WorkX(j) = -ComAnalysis.PatchHalfInt + (j - 1) * ComAnalysis.PatchDel
		Next j
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				' The squared modulus Re²+Im² of each FFT cell is its intensity.
				ComAnalysis.PointTemp(i, j) = (ComAnalysis.PointTemp(i, j) ^ 2) + (ComAnalysis.PointTemp(ComAnalysis.NfftGrid + i, j) ^ 2)
			Next j
		Next i
		I1 = ComAnalysis.NfftGrid
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				' Uses the same half-swap as Exe_FFT2forOTF, so with I1 = 64 the (1,1) term lands
				' at (33,33).
				ComAnalysis.PointSpread(i, j) = ComAnalysis.PointTemp((i + (I1 / 2) - 1) Mod I1 + 1, (j + (I1 / 2) - 1) Mod I1 + 1)
			Next j
		Next i
		ComAnalysis.TotalIntensity = 0
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpread(i, j)
			Next j
		Next i
		' The reference pass stores its peak in FreeIntensity and its whole pattern in
		' FreePointSpread, then returns without exporting. A pass with flag 0 divides by that
		' stored peak, so a reference pass has to run first. Any other flag value skips
		' normalisation.
		If ComAnalysis.AberrationFree = 1 Then
			ComAnalysis.FreeIntensity = ComAnalysis.PointSpread(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1)
			For i = 1 To ComAnalysis.NfftGrid
				For j = 1 To ComAnalysis.NfftGrid
					ComAnalysis.FreePointSpread(i, j) = ComAnalysis.PointSpread(i, j)
				Next j
			Next i
			Exit Sub
		ElseIf ComAnalysis.AberrationFree = 0 Then
			For i = 1 To ComAnalysis.NfftGrid
				For j = 1 To ComAnalysis.NfftGrid
					ComAnalysis.PointSpread(i, j) = ComAnalysis.PointSpread(i, j) / ComAnalysis.FreeIntensity ' Norm
				Next j
			Next i
		End If
		'----------------------------------------------
		'   Set  for the RayAimingEval() --> 
		'----------------------------------------------
		I1 = 0
		' Points are numbered row by row. Past 65536 points the routine warns and returns before
		' NOBS is assigned, so NOBS keeps its earlier value.
		For i = 1 To ComAnalysis.NimgGrid
			For j = 1 To ComAnalysis.NimgGrid
				I1 = I1 + 1
				If I1 > 65536 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Nbr Of Aperture Division exceeds the limit.")
					Else
						MsgBox("瞳分割数が制限を超えます")
					End If
					Exit Sub
				End If
				DEFINI.Xdatb(I1) = WorkY(i)
				DEFINI.Xdata(I1) = WorkX(j)
				' The +1 offset aligns the image grid with the shifted FFT grid: with NfftGrid =
				' 64, image cell 32 reads FFT cell 33, the centre, matching WorkX(32) = 0.
				DEFINI.Ydata(I1) = ComAnalysis.PointSpread(i + 1, j + 1) ' for GridWise
				' YCdata is added to rather than assigned, so it collects the weighted sum over
				' successive wavelengths and has to be cleared before the first.
				DEFINI.YCdata(I1) = DEFINI.YCdata(I1) + ComAnalysis.PointSpread(i + 1, j + 1) * (ComAnalysis.WaveWgt(iWave) / TotalWgt) ' for Object Variables
				DEFINI.YFdata(I1) = 0.0#
			Next j
		Next i
		DEFINI.NOBS = I1
		DEFINI.NDPstat = 1
		DEFINI.NDPend = DEFINI.NOBS
		Exit Sub
	End Sub
	'==========================================================================
	Private Sub Exe_DirectOTF(ByRef iWave As Object)
		'--------------------------------------------------------------------------
		' Fourier translation using The Direct Fourier Transformation method. 
		'--------------------------------------------------------------------------
		Dim Xb, Yb, SumW, RealK, ImagK, WorkXW, WorkYW, WorkAMP, WorkMTF, Nu As Double
		Dim i, j As Short
		Dim pi As Double
		'-----------------------------
		'   Data Set up for DFT
		'-----------------------------
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		pi = 3.14159265358979
		ComAnalysis.TotalIntensity = 0
		' TotalIntensity sums PointSpreadTemp as Exe_DirectPSF fills it, and every transform sum
		' below is divided by it.
		For i = 1 To ComAnalysis.NimgGrid
			For j = 1 To ComAnalysis.NimgGrid
				ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpreadTemp(i, j)
			Next j
		Next i
		Frequency = 0
		' Frequency and iFrq are not local. Frequency starts at 0 and is stepped before use, so
		' MTFfrqInterval = 10 with MTFstepNbr = 5 samples 10, 20, 30, 40 and 50.
		For iFrq = 1 To ComAnalysis.MTFstepNbr
			Frequency = Frequency + ComAnalysis.MTFfrqInterval
			ComAnalysis.MtfFrequency(iFrq) = Frequency ' Freq [/mm]
			RealK = 0
			ImagK = 0
			WorkMTF = 0
			Nu = 0
			SumW = ComAnalysis.WaveWgt(iWave) / TotalWgt
			' This sum transforms along X only, weighting each pixel by cos(2π·f·Xb) of its column
			' position over the whole grid.
			For i = 1 To ComAnalysis.NimgGrid
				For j = 1 To ComAnalysis.NimgGrid
					Xb = (-ComAnalysis.PatchHalfInt + (j - 1) * ComAnalysis.PatchDel)
					WorkAMP = ComAnalysis.PointSpreadTemp(i, j)
					RealK = RealK + WorkAMP * Math.Cos(2 * pi * Frequency * Xb)
				Next j
			Next i
			' The Y sums use row position Yb but visit only columns 1..NimgGrid2 with weight 2,
			' plus the middle column with weight 1. That equals a full-width sum because
			' Exe_DirectPSF mirrors each row about the middle column: with NimgGrid = 63, columns
			' 1–31 count twice and column 32 once.
			For i = 1 To ComAnalysis.NimgGrid
				Yb = ComAnalysis.PatchHalfInt - (i - 1) * ComAnalysis.PatchDel
				For j = 1 To ComAnalysis.NimgGrid2
					Xb = (-ComAnalysis.PatchHalfInt + (j - 1) * ComAnalysis.PatchDel)
					WorkAMP = ComAnalysis.PointSpreadTemp(i, j)
					ImagK = ImagK + WorkAMP * Math.Cos(2 * pi * Frequency * Yb) * 2
					WorkMTF = WorkMTF + WorkAMP * Math.Sin(2 * pi * Frequency * Yb) * 2
				Next j
				j = ComAnalysis.NimgGrid2 + 1
				Xb = (-ComAnalysis.PatchHalfInt + (j - 1) * ComAnalysis.PatchDel)
				WorkAMP = ComAnalysis.PointSpreadTemp(i, j)
				ImagK = ImagK + WorkAMP * Math.Cos(2 * pi * Frequency * Yb) 'OK
				WorkMTF = WorkMTF + WorkAMP * Math.Sin(2 * pi * Frequency * Yb)
			Next i
			'-------------------------------------------------
			'   Norm, Total Sum Rate of Intensity, in case that the above integration is inconsistent.
			'--------------------------------------------------   
			RealK = Math.Abs(RealK) / ComAnalysis.TotalIntensity
			ImagK = ImagK / ComAnalysis.TotalIntensity
			WorkMTF = WorkMTF / ComAnalysis.TotalIntensity
			' Nu is the modulus of the normalised Y cosine and sine sums, so all intensity at Yb =
			' 0 gives ImagK = 1, WorkMTF = 0 and Nu = 1.
			Nu = Math.Sqrt(ImagK * ImagK + WorkMTF * WorkMTF)
			' Each result is offset by the class fields RS, RMC, RMS and RM and scaled by this
			' wavelength's SumW. It is then added into row 0 of the matching Mtf array, so those
			' arrays accumulate over calls.
			RealK = RS + RealK * SumW
			ImagK = RMC + ImagK * SumW ' spatial Cos 
			WorkMTF = RMS + WorkMTF * SumW ' spatial Sin
			Nu = RM + Nu * SumW
			MtfRS(0, iFrq) = MtfRS(0, iFrq) + RealK
			MtfRMC(0, iFrq) = MtfRMC(0, iFrq) + ImagK
			MtfRMS(0, iFrq) = MtfRMS(0, iFrq) + WorkMTF
			MtfRM(0, iFrq) = MtfRM(0, iFrq) + Nu
		Next iFrq
		Exit Sub
	End Sub
	'==========================================================================
	Private Sub Exe_DirectPSF(ByRef iWave As Object)
		'--------------------------------------------------------------------------
		'   This is the Algorisdm of Huygen's principle with the Point Spread 
		'   function.
		'   OTF <-  FFT <- PSF <- E(x,v) <- E0 <- The Aplanic law
		'--------------------------------------------------------------------------
		Dim Xv, E0Re, E0Rew, E0Im, FaimOpd As Double
		Dim i, j As Integer
		Dim JA, JB As Integer
		Dim JP As Integer
		Dim Iwork, MapCount As Integer
		Dim pi, XA As Double
		Dim WorkO As Double
		Dim YOffC As Double
		Dim MaxContim As Integer
		' ReDim zeroes both scratch grids, but PointSpread is not reset here and is added to
		' below.
		ReDim ComAnalysis.PointSpreadTemp(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		ReDim WaveMapTemp(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
		JP = 0
		'--------------------------------------------------------------------------
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		pi = 3.14159265358979
		'--------------------------------------------------------------------------
		'   Data Set up to start new process from the Center, ie, out to in.
		'-------------------------------------------------------------------
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				ComAnalysis.PointSpreadTemp(i, j) = 0.0#
			Next j
		Next i
		'---------
		' WaveMap -> WaveMapTemp
		'---------
		For i = 1 To ComAnalysis.NfftGrid
			For j = 1 To ComAnalysis.NfftGrid
				WaveMapTemp(i, j) = WaveMap(i, j)
			Next j
		Next i
		'---------------------------------------------   
		'   Set up for the YOffset pixel 
		'-----------------------------------------------------------------
		If ComAnalysis.IntensityPatch = 0 Then
			ComAnalysis.PatchDel = ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001 * ComAnalysis.FNBY * (ComAnalysis.NpupilDev / ComAnalysis.NfftGrid)
		Else
			ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / (ComAnalysis.NimgGrid - 1) ' per FFT 2D Grid  
		End If
		ComAnalysis.PatchHalfInt = ComAnalysis.PatchDel * ComAnalysis.NimgGrid2
		' Unlike Exe_FFT2forPSF, WorkY here carries no YshiftRSPH offset.
		For i = 1 To ComAnalysis.NimgGrid
			WorkY(i) = ComAnalysis.PatchHalfInt - (i - 1) * ComAnalysis.PatchDel
		Next i
		For j = 1 To ComAnalysis.NimgGrid
			WorkX(j) = -ComAnalysis.PatchHalfInt + (j - 1) * ComAnalysis.PatchDel
		Next j
		' FaimOpd is the same path-to-phase factor that Exe_FFT2forPSF applies to WaveMap.
		FaimOpd = 2 * pi / (ComAnalysis.WaveLen(iWave) * 0.001) ' dimensionless 
		'------------------------------------------------------------------
		'   this is E(x1,v1) -> E(x,v)
		'-----------------------------------------------------------------    
		JP = 0
		' When RayObjYV is 0 only rows 1..NimgGrid2+1 are computed and the lower half is mirrored
		' afterwards. Columns always stop at NimgGrid2+1 and are mirrored per pixel.
		MaxContim = ComAnalysis.NimgGrid
		'if RayObjYV=0 then plot area in v limited in first quadlnt
		If DEFINI.RayObjYV = 0 Then MaxContim = ComAnalysis.NimgGrid2 + 1
		For i = 1 To MaxContim
			YOffC = WorkY(i) ' YOffset
			For j = 1 To ComAnalysis.NimgGrid2 + 1
				XA = WorkX(j)
				E0Re = 0.0#
				E0Im = 0.0#
				' WaveMapTemp is reloaded for every image pixel so the previous pixel's tilt does
				' not carry over, at the cost of a full NfftGrid² copy each time.
				For JA = 1 To ComAnalysis.NfftGrid
					For JB = 1 To ComAnalysis.NfftGrid
						WaveMapTemp(JA, JB) = WaveMap(JA, JB)
					Next JB
				Next JA
				Iwork = 0
				' Only cells from NfftGrid4+1 to NfftGrid3 with nonzero AmpMap take part. Each
				' gets a term linear in the image position, (ExitY·YOffC + ExitX·XA)/SphereImR,
				' added to its path.
				For JA = ComAnalysis.NfftGrid4 + 1 To ComAnalysis.NfftGrid3 ' different area different factor
					For JB = ComAnalysis.NfftGrid4 + 1 To ComAnalysis.NfftGrid3
						If AmpMap(JA, JB) <> 0 Then
							'----------------------------------------------------
							'   k(v,y)
							'---------------------------------------------------
							Xv = (ExitY(JA, JB) * YOffC + ExitX(JA, JB) * XA) / ComAnalysis.SphereImR
							WaveMapTemp(JA, JB) = WaveMap(JA, JB) + Xv ' For RayAiming
						End If
					Next JB
				Next JA
				'----------------------------------------------------    
				'  Set up  E(k,yOffC) E0(k,ye) E0(kre,ke) E0(kim,ke)
				'----------------------------------------------------------------
				E0Re = 0.0#
				E0Im = 0.0#
				For JA = ComAnalysis.NfftGrid4 + 1 To ComAnalysis.NfftGrid3 ' different area different factor
					For JB = ComAnalysis.NfftGrid4 + 1 To ComAnalysis.NfftGrid3
						If AmpMap(JA, JB) <> 0 Then
							' Iwork counts the contributing pupil cells; the tilt loop leaves it
							' at zero.
							Iwork = Iwork + 1
							WorkO = WaveMapTemp(JA, JB)
							E0Re = E0Re + Math.Cos(FaimOpd * WorkO)
							E0Im = E0Im + Math.Sin(FaimOpd * WorkO)
						End If
					Next JB
				Next JA
				'----------------------------------------------------------------
				'   E0(k=0,1)-> FourTrns -> PointSpreadTemp * Amplifi.Factor
				'----------------------------------------------------------------
				If Iwork > 0 Then
					' This is the squared modulus of the phasor sum over Iwork². A flat wavefront
					' with Iwork = 100 gives E0Re = 100, E0Im = 0 and E0Rew = 10000/10000 = 1, so
					' values are relative to an unaberrated pupil of the same size.
					E0Rew = (E0Re ^ 2 + E0Im ^ 2) ' E0Rew= E0Re*E0Re+E0Im*E0Im
					E0Rew = E0Rew / Iwork ^ 2 ' 2nd
					'--------------------
					ComAnalysis.PointSpreadTemp(i, j) = E0Rew
					' PointSpreadTemp keeps this wavelength alone for Exe_DirectOTF, while
					' PointSpread gathers the weighted total.
					ComAnalysis.PointSpread(i, j) = ComAnalysis.PointSpread(i, j) + E0Rew * ComAnalysis.WaveWgt(iWave) / TotalWgt ' 3rd
				Else
					'----------------------------------
					'  Point Spread Norm 
					'--------------------------------
					E0Rew = 0.0#
					' With no lit pupil cell the pixel is zero and PointSpread gains nothing.
					ComAnalysis.PointSpreadTemp(i, j) = 0.0#
					ComAnalysis.PointSpread(i, j) = ComAnalysis.PointSpread(i, j) + E0Rew * ComAnalysis.WaveWgt(iWave) / TotalWgt ' 3rd
				End If
				'-----------------------------------
				' Mirror into the field X<0
				'-----------------------------------
				ComAnalysis.PointSpreadTemp(i, ComAnalysis.NimgGrid + 1 - j) = ComAnalysis.PointSpreadTemp(i, j)
				ComAnalysis.PointSpread(i, ComAnalysis.NimgGrid + 1 - j) = ComAnalysis.PointSpread(i, j)
			Next j
		Next i
		If DEFINI.RayObjYV = 0 Then
			' Row i is copied to NimgGrid+1−i, so rows 33..63 are filled from rows 31..1 when
			' NimgGrid = 63.
			For i = 1 To ComAnalysis.NimgGrid2
				For j = 1 To ComAnalysis.NimgGrid
					ComAnalysis.PointSpreadTemp(ComAnalysis.NimgGrid + 1 - i, j) = ComAnalysis.PointSpreadTemp(i, j)
					ComAnalysis.PointSpread(ComAnalysis.NimgGrid + 1 - i, j) = ComAnalysis.PointSpread(i, j)
				Next j
			Next i
		End If
		' RayInterFace 7 keeps the grids but skips the DEFINI export.
		If ComAnalysis.RayInterFace = 7 Then
			Exit Sub
		End If
		'-----------------------------------
		' for the RayAimingEval()
		'-----------------------------------
		MapCount = 0
		' This export matches Exe_FFT2forPSF but reads PointSpreadTemp without an index offset,
		' since this grid is already in image coordinates.
		For i = 1 To ComAnalysis.NimgGrid
			For j = 1 To ComAnalysis.NimgGrid
				MapCount = MapCount + 1
				If MapCount > 65536 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Nbr of Aperture Division exceeds the limit.")
					Else
						MsgBox("瞳分割数が制限を超えます")
					End If
					Exit Sub
				End If
				DEFINI.Xdatb(MapCount) = WorkY(i)
				DEFINI.Xdata(MapCount) = WorkX(j)
				DEFINI.Ydata(MapCount) = ComAnalysis.PointSpreadTemp(i, j)
				DEFINI.YCdata(MapCount) = DEFINI.YCdata(MapCount) + DEFINI.Ydata(MapCount) * (ComAnalysis.WaveWgt(iWave) / TotalWgt)
				DEFINI.YFdata(MapCount) = 0.0#
			Next j
		Next i
		DEFINI.NOBS = MapCount
		DEFINI.NDPstat = 1
		DEFINI.NDPend = DEFINI.NOBS
		' File numbers 8 and 9 are closed on the normal return path.
		FileClose(8)
		FileClose(9)
		Exit Sub
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		FileClose(8)
		MsgBox("Err.number = " & Err.Number)
		If Err.Number = 76 Then
			If ComAnalysis.Language = "ENG" Then
				MsgBox("Folder path Not found.--RayEval1-Exe_DirectPSF", , DEFINI.AppName)
			Else
				MsgBox("パスが見つかりません。--RayEval1-Exe_DirectPSF", , DEFINI.AppName)
			End If
		Else
			If ComAnalysis.Language = "ENG" Then
				MsgBox("Unexpected Error.--RayEval1-Exe_DirectPSF", , DEFINI.AppName)
			Else
				MsgBox("予期しないエラーが発生しました--RayEval1-Exe_DirectPSF", , DEFINI.AppName)
			End If
		End If
		JP = 1
		Resume Next
	End Sub
	'=========================================================================
	Private Sub FFT_MTFa(ByRef iWave As Object) ' FFT result MTF -> T output
		'--------------------------------------------------------------------------
		'   Fourier translation using the FFT algorism
		'   Center line (UorV=N/2+1) of Aerial Image Distribution -> frequ. & contrast
		'--------------------------------------------------------------------------
		Dim pi As Double = 3.14159265358979
		Dim i As Short
		' MtfFrequency is filled as in Exe_DirectOTF, independently of the CutOffFrqDel spacing
		' the cuts below use.
		Frequency = 0
		For iFrq = 1 To ComAnalysis.MTFstepNbr
			Frequency = Frequency + ComAnalysis.MTFfrqInterval
			ComAnalysis.MtfFrequency(iFrq) = Frequency ' Freq [/mm]
		Next iFrq
		' This cut runs along DMTF's centre row, stepping left from the centre column: with
		' NfftGrid2 = 32, i = 1 reads column 32 and i = 31 reads column 2, placed at X =
		' CutOffFrqDel·i.
		For i = 1 To ComAnalysis.NfftGrid2 - 1
			If ComAnalysis.RayAiming <> 1 Then
				DEFINI.Xdata(i) = ComAnalysis.CutOffFrqDel * i
				DEFINI.Ydata(i) = ComAnalysis.DMTF(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1 - i)
			ElseIf ComAnalysis.RayAiming = 1 Then
				DEFINI.Xdata(i) = ComAnalysis.CutOffFrqDel * i
				' With RayAiming = 1 the real part DMTFcos replaces the modulus. It is divided by
				' its own centre value and made positive, because Exe_FFT2forOTF leaves DMTFcos
				' unscaled.
				DEFINI.Ydata(i) = ComAnalysis.DMTFcos(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1 - i)
				DEFINI.Ydata(i) = Math.Abs(DEFINI.Ydata(i) / ComAnalysis.DMTFcos(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1))
			End If
		Next i
		'++++++outputY
		AkimaMTFa(iWave, 0)
		' The second cut runs along the centre column, stepping upward from the centre row, and
		' overwrites Xdata and Ydata after the first AkimaMTFa call.
		For i = 1 To ComAnalysis.NfftGrid2 - 1
			If ComAnalysis.RayAiming <> 1 Then
				DEFINI.Xdata(i) = ComAnalysis.CutOffFrqDel * i
				DEFINI.Ydata(i) = ComAnalysis.DMTF(ComAnalysis.NfftGrid2 + 1 - i, ComAnalysis.NfftGrid2 + 1)
			ElseIf ComAnalysis.RayAiming = 1 Then
				DEFINI.Xdata(i) = ComAnalysis.CutOffFrqDel * i
				DEFINI.Ydata(i) = ComAnalysis.DMTFcos(ComAnalysis.NfftGrid2 + 1 - i, ComAnalysis.NfftGrid2 + 1)
				DEFINI.Ydata(i) = Math.Abs(DEFINI.Ydata(i) / ComAnalysis.DMTFcos(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1))
			End If
		Next i
		'+++++++outputX
		AkimaMTFa(iWave, 1)
	End Sub
End Class
