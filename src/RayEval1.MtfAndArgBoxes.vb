' Derives one-dimensional tangential and sagittal MTF curves from a two-dimensional MTF grid
' (DMTF, or DMTFcos when RayAiming is 1) and hosts the argument text-box handlers of the form.
' FFT_MTFa and FFT_MTFb first fill MtfFrequency with evenly spaced frequencies, then load a line
' of grid samples into the shared Xdata/Ydata buffers and call AkimaMTFa or AkimaMTFb, which read
' those buffers. Each buffer must therefore be refilled before each fitting call. The fits are
' evaluated at every MtfFrequency and stored per wavelength in MtfRS (TanOrSagi 0) or MtfRM
' (otherwise), with a weighted sum in slot 0. FFT_MTF2 instead fits a two-dimensional spline,
' which it reads back from a file, and SplineExe passes control to the AspG form.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Multiplies MtfIn by 1 or 0 depending on whether MtfFrequency at the shared index iFrq
	''' exceeds a cutoff. The base is NAexitPup = 2*ImgNA/(WaveLen(1)*0.001), and both GorD branches
	''' compute it the same way. For example, ImgNA 0.1, WaveLen(1) 500 and ChiefMemory(12) 0.9 give
	''' a base of 0.4, FcutN 0.36 and FcutP 0.2916. TorS 1 uses FcutP and any other TorS uses FcutN.
	''' </summary>
	Private Sub AdjustMTF(ByRef iWave As Short, ByRef Tfrq As Double, ByRef MtfIn As Double, ByRef FactedMTF As Double, ByRef TorS As Short, ByRef GorD As String)

		Dim NAexitPup As Double
		Dim FcutP As Double
		Dim FcutN As Double
		Dim iTAG As Double
		Dim FactorT As Double
		
		If GorD = "D" Then
			NAexitPup = 2 * (ImgNA) / (WaveLen(1) * 0.001)
		Else
			NAexitPup = 2 * (ImgNA) / (WaveLen(1) * 0.001)
		End If
		
		FcutP = NAexitPup * DEFINI.ChiefMemory(12) ^ 3
		FcutN = NAexitPup * DEFINI.ChiefMemory(12)
		' Taking the magnitude keeps the cutoffs positive when the NA or ChiefMemory(12) is
		' negative, so the comparison with a positive frequency still makes sense.
		FcutP = System.Math.Abs(FcutP)
		FcutN = System.Math.Abs(FcutN)
		
		' iTAG acts as a pass/block gate: it stays 1 unless the frequency lies beyond the cutoff,
		' which forces FactedMTF to zero.
		iTAG = 1
		
		'ref objects
		If TorS = 1 Then
			If (MtfFrequency(iFrq) > FcutP) Then
				iTAG = 0
			End If
			FactedMTF = MtfIn * iTAG
		Else
			If (MtfFrequency(iFrq) > FcutN) Then
				iTAG = 0
			End If
			FactedMTF = MtfIn * iTAG
		End If
		
	End Sub
	
	''' <summary>
	''' Fits a one-sided Akima spline to the samples Xdata(1..NfftGrid2-1) with a fixed point at the
	''' origin. It then evaluates the spline at each MtfFrequency for wavelength iWave.
	''' </summary>
	Private Sub AkimaMTFa(ByRef iWave As Object, ByRef TanOrSagi As Object)
		Dim DataStartP As Short
		Dim DataEndP As Short
		Dim NforAkima_Renamed As Short
		Dim NsplineD3 As Short
		Dim StepS As Short
		Dim MtfBuff As Double
		Dim F_evalOBJ As Double
		Dim PBeval As Double
		Dim KyokuritsuR As Double
		Dim F_eval As Double
		Dim SplineVal As Double
		Dim SplineD2 As Double
		  
		If RealNAFlag = 1 Then
			F_evalOBJ = 2 * RealNA / (WaveLen(CInt(iWave)) * 0.001)
		Else
			F_evalOBJ = 2 * ImgNA / (WaveLen(CInt(iWave)) * 0.001)
		End If
		
		DataStartP = 1
		' For NfftGrid2 = 32 there are 31 spline points (the origin plus 30 samples), and SplineD3
		' holds 3 + 31 + 30*4 = 154 values.
		DataEndP = NfftGrid2 - 1
		NforAkima_Renamed = DataEndP - DataStartP + 1
		NsplineD3 = 3 + NforAkima_Renamed + (NforAkima_Renamed - 1) * 4
		
		Dim Akima_X((NforAkima_Renamed) - 1) As Double
		Dim Akima_Y((NforAkima_Renamed) - 1) As Double
		Dim SplineD3((NsplineD3) - 1) As Double
		
		'X=0 boundary condition treatment
		Akima_X(0) = 0#
		' Pinning the value to 1 at zero frequency anchors the curve, because the grid samples
		' copied below start at index 1 and never include the origin.
		Akima_Y(0) = 1#
		For StepS = 1 To NforAkima_Renamed - 1
			Akima_X(StepS) = Xdata(StepS)
			Akima_Y(StepS) = Ydata(StepS)
		Next StepS


		' SplineD3 must be sized with the same NforAkima_Renamed passed here, because the
		' evaluation below reads the coefficients back from it.
		Call BuildAkimaSpline(Akima_X, Akima_Y, NforAkima_Renamed, SplineD3)

		PBeval = F_evalOBJ * ChiefMemory(12) ^ 3
		KyokuritsuR = F_evalOBJ * ChiefMemory(12)

		For iFrq = 1 To MTFstepNbr
			If TanOrSagi = 0 Then
				'FFTV2
				MtfBuff = MtfFrequency(iFrq)
				MtfBuff = System.Math.Abs(MtfBuff)

				Call SplineDifferentiation(SplineD3, MtfFrequency(iFrq), SplineVal, F_eval, SplineD2)
				RS = SplineVal
				'Akima's Smoothing
				If RayAiming = 1 Then
				End If
				If RayAiming = 1 Then
					Dim OblicityF As Double = 1.0# - MtfFrequency(iFrq) / KyokuritsuR
				End If

				' Spline overshoot can go below zero. The value is folded to its magnitude so the
				' stored MTF is never negative.
				If RS < 0 Then
					RS = Math.Abs(RS)
				End If
				MtfRS(CInt(iWave), iFrq) = RS
				' Slot 0 only ever accumulates, so it must be zeroed before the first wavelength
				' is processed. It equals the weighted mean when TotalWgt is the sum of the
				' WaveWgt values.
				MtfRS(0, iFrq) = MtfRS(0, iFrq) + RS * WaveWgt(CInt(iWave)) / TotalWgt
			Else
				'FFTV2
				MtfBuff = MtfFrequency(iFrq)
				MtfBuff = System.Math.Abs(MtfBuff)
				Call SplineDifferentiation(SplineD3, MtfFrequency(iFrq), SplineVal, F_eval, SplineD2)
				RM = SplineVal
				'Akima's Smoothing
				If RayAiming = 1 Then
				End If
				If RayAiming = 1 Then
					Dim OblicityF As Double = 1.0# - MtfFrequency(iFrq) / PBeval
				End If

				If RM < 0 Then
					RM = Math.Abs(RM)
				End If
				MtfRM(CInt(iWave), iFrq) = RM
				MtfRM(0, iFrq) = MtfRM(0, iFrq) + RM * WaveWgt(CInt(iWave)) / TotalWgt
			End If
		Next iFrq


	End Sub
	
	''' <summary>
	''' Fits an Akima spline to a full two-sided line of samples, without an origin anchor and
	''' without sign folding, so negative fitted values are stored as they are. The copy always
	''' starts at Xdata(1); StepSV and StepEV only set how many points are used.
	''' </summary>
	Private Sub AkimaMTFb(ByRef iWave As Object, ByRef TanOrSagi As Object, ByRef StepSV As Object, ByRef StepEV As Object)
		Dim DataStartP As Short
		Dim DataEndP As Short
		Dim NforAkima_Renamed As Short
		Dim NsplineD3 As Short
		Dim StepS As Short
		Dim MtfBuff As Double
		Dim F_evalOBJ As Double
		Dim PBeval As Double
		Dim KyokuritsuR As Double
		Dim F_eval As Double
		Dim SplineVal As Double
		
		DataStartP = StepSV
		DataEndP = StepEV
		NforAkima_Renamed = DataEndP - DataStartP + 1
		NsplineD3 = 3 + NforAkima_Renamed + (NforAkima_Renamed - 1) * 4
		
		Dim Akima_X((NforAkima_Renamed) - 1) As Double
		Dim Akima_Y((NforAkima_Renamed) - 1) As Double
		Dim SplineD3((NsplineD3) - 1) As Double
		
		For StepS = 0 To NforAkima_Renamed - 1
			Akima_X(StepS) = Xdata(StepS + 1)
			Akima_Y(StepS) = Ydata(StepS + 1)
		Next StepS

		Call BuildAkimaSpline(Akima_X, Akima_Y, NforAkima_Renamed, SplineD3)


		For iFrq = 1 To MTFstepNbr
			If TanOrSagi = 0 Then
				'FFTV2
				Call SplineDifferentiation(SplineD3, MtfFrequency(iFrq), SplineVal, F_eval, MtfBuff)
				RS = SplineVal
				MtfRS(CInt(iWave), iFrq) = RS
				MtfRS(0, iFrq) = MtfRS(0, iFrq) + RS * WaveWgt(CInt(iWave)) / TotalWgt
			Else
				'FFTV2
				Call SplineDifferentiation(SplineD3, MtfFrequency(iFrq), SplineVal, F_eval, MtfBuff)
				RM = SplineVal
				MtfRM(CInt(iWave), iFrq) = RM
				MtfRM(0, iFrq) = MtfRM(0, iFrq) + RM * WaveWgt(CInt(iWave)) / TotalWgt
			End If
		Next iFrq

	End Sub
	
	''' <summary>
	''' Turns the whole NimgGrid by NimgGrid DMTF grid into scattered points and has them fitted as
	''' a two-dimensional spline. It then samples that spline along the X axis and along the Y axis,
	''' writing only the slot-0 (weighted) MTF arrays.
	''' </summary>
	Private Sub FFT_MTF2(ByRef iWave As Object)
		
		'2-dimensional B-Spline
		
		Dim NOB As Integer
		Dim i As Short
		Dim j As Short
		Dim Ntmp As Integer
		Dim k As Integer
		Dim NsplGrid As Short
		Dim NsplGrid2 As Short
		Dim NbufX As Short
		Dim NbufY As Short
		Dim Xbuff As Double
		Dim Ybuff As Double
		Dim Mtf As Double
		Dim Xdat As Double
		Dim Ydat As Double
		Dim N_bs0_X As Double
		Dim N_bs0_Y As Double
		Dim SplineD3() As Double
		Dim Fbuff() As Double
		Dim Fbuff2() As Double
		
		
		NOB = 0
		For i = 1 To NimgGrid
			For j = 1 To NimgGrid
				NOB = NOB + 1
				' A grid larger than 65536 points aborts with a message before anything is fitted.
				If NOB > 65536 Then
					If Language = "ENG" Then
						MsgBox("Nbr Of Aperture Division exceeds the limit.")
					Else
						MsgBox("瞳分割数が制限を超えます")
					End If
					Exit Sub
				End If
				' Xdatb runs down from +CutOffFrq as i grows and Xdata runs up from -CutOffFrq as
				' j grows. DMTF is read one index further in each direction.
				Xdatb(NOB) = CutOffFrq - CutOffFrqDel * (i - 1)
				Xdata(NOB) = -CutOffFrq + CutOffFrqDel * (j - 1)
				Ydata(NOB) = DMTF(i + 1, j + 1)
				YFdata(NOB) = 0
				
				If i = NimgGrid2 + 1 And j = NimgGrid2 + 1 Then
				End If
				If i = NimgGrid2 + 1 And j > NimgGrid2 + 1 Then
				End If
				If j = NimgGrid2 + 1 And i < NimgGrid2 + 1 Then
				End If
				
			Next j
		Next i
		
		' The point count and data range are set in shared state before CreateSplineD3Data is
		' called.
		NOBS = NOB
		NDPstat = 1
		NDPend = NOBS
		
		Call CreateSplineD3Data()
		
		' The file's first value is the total length, stored into SplineD3(0), and the remaining
		' Ntmp-1 values follow. Elements 2 and 3 give the spline grid sizes used below.
		FileOpen(9, "SplineBuilded", OpenMode.Input)
		Input(9, Ntmp)
		ReDim SplineD3(Ntmp - 1)
		SplineD3(0) = Ntmp
		For k = 1 To Ntmp - 1
			Input(9, SplineD3(k))
		Next k
		FileClose((9))
		
		NsplGrid = SplineD3(2)
		NsplGrid2 = SplineD3(3)
		
		NbufX = NsplGrid - 1
		NbufY = NsplGrid2 - 1
		ReDim Fbuff(NbufX)
		ReDim Fbuff2(NbufY)
		
		Frequency = 0
		' Frequencies start at one interval, not at zero. For example, an interval of 10 with 5
		' steps gives 10, 20, 30, 40 and 50.
		For iFrq = 1 To MTFstepNbr
			Frequency = Frequency + MTFfrqInterval
			MtfFrequency(iFrq) = Frequency
		Next iFrq
		
		For iFrq = 1 To MTFstepNbr
			Xdat = MtfFrequency(iFrq)
			Ydat = 0
			' With Ydat = 0 the spline is sampled along the X axis for the tangential curve. The
			' next loop fixes Xdat = 0 to sample along the Y axis for the sagittal curve.
			Call SplineDifferentiation2D(SplineD3, Xdat, Ydat, N_bs0_X, Mtf, Xbuff, Ybuff)
			RS = N_bs0_X
			MtfRS(0, iFrq) = RS
		Next iFrq
		
		For iFrq = 1 To MTFstepNbr
			Xdat = 0
			Ydat = MtfFrequency(iFrq)
			Call SplineDifferentiation2D(SplineD3, Xdat, Ydat, N_bs0_X, Mtf, Xbuff, Ybuff)
			RM = N_bs0_X
			MtfRM(0, iFrq) = RM
		Next iFrq


		Exit Sub
		
	End Sub
	
	
	''' <summary>
	''' Samples the grid outward from its centre along the centre row, and then along the centre
	''' column, fitting each half-line with AkimaMTFa.
	''' </summary>
	Private Sub FFT_MTFa(ByRef iWave As Object)
		Dim PAI As Double
		Dim i As Short
		Dim j As Short
		
		' Init
		PAI = 3.14159265358979
		Frequency = 0
		For iFrq = 1 To MTFstepNbr   '  ------------------------MtfFrequency
			Frequency = Frequency + MTFfrqInterval
			MtfFrequency(iFrq) = Frequency
		Next iFrq
		
		
		For i = 1 To NfftGrid2 - 1
			' ----- RayAiming = 1
			If RayAiming <> 1 Then
				'Akima's Smoothing
				Xdata(i) = CutOffFrqDel * i
				' Moving from the centre cell toward lower column indices, sample i sits at
				' frequency CutOffFrqDel*i.
				Ydata(i) = DMTF(NfftGrid2 + 1, NfftGrid2 + 1 - i)
			Else
				If RayAiming = 1 Then
					Xdata(i) = CutOffFrqDel * i
					Ydata(i) = DMTFcos(NfftGrid2 + 1, NfftGrid2 + 1 - i)
					' With RayAiming 1 the samples are taken from DMTFcos, divided by its centre
					' value and taken as a magnitude, so the line is normalised to 1 at the
					' centre.
					Ydata(i) = Math.Abs(Ydata(i) / DMTFcos(NfftGrid2 + 1, NfftGrid2 + 1))
				End If
			End If
		Next i
		Call AkimaMTFa(iWave, 0)
		
		For i = 1 To NfftGrid2 - 1
			' ----- RayAiming = 1
			If RayAiming <> 1 Then
				'Akima's Smoothing
				Xdata(i) = CutOffFrqDel * i
				' The second pass walks the centre column toward lower row indices, and its result
				' goes to MtfRM.
				Ydata(i) = DMTF(NfftGrid2 + 1 - i, NfftGrid2 + 1)
			Else
				If RayAiming = 1 Then
					Xdata(i) = CutOffFrqDel * i
					Ydata(i) = DMTFcos(NfftGrid2 + 1 - i, NfftGrid2 + 1)
					Ydata(i) = Math.Abs(Ydata(i) / DMTFcos(NfftGrid2 + 1, NfftGrid2 + 1))
				End If
			End If
		Next i
		Call AkimaMTFa(iWave, 1)

	End Sub
	
	''' <summary>
	''' Samples the full centre row and then the full centre column, each with NfftGrid-1 points,
	''' and fits each line with AkimaMTFb.
	''' </summary>
	Private Sub FFT_MTFb(ByRef iWave As Object)
		Dim PAI As Double
		Dim i As Short
		Dim j As Short
		Dim StepSV As Short
		Dim StepEV As Short
		
		' Init
		PAI = 3.14159265358979
		Frequency = 0
		For iFrq = 1 To MTFstepNbr   '  ------------------------MtfFrequency
			Frequency = Frequency + MTFfrqInterval
			MtfFrequency(iFrq) = Frequency
		Next iFrq
		
		
		For i = 1 To NfftGrid - 1
			'Akima's Smoothing
			Xdata(i) = -CutOffFrq + CutOffFrqDel * (i - 1)
			Ydata(i) = DMTF(NfftGrid2 + 1, i + 1)
		Next i
		StepSV = 1
		StepEV = NfftGrid - 1
		Call AkimaMTFb(iWave, 0, StepSV, StepEV)

		For i = 1 To NfftGrid - 1
			'Akima's Smoothing
			Xdata(i) = CutOffFrq - CutOffFrqDel * (i - 1)
			Ydata(i) = DMTF(i + 1, NfftGrid2 + 1)
		Next i
		StepSV = 1
		StepEV = NfftGrid - 1
		Call AkimaMTFb(iWave, 1, StepSV, StepEV)
	End Sub
	
	''' <summary>
	''' Runs OptimSPDFunc2 for a single object point and wavelength, showing a message and stopping
	''' when it reports a failure. The wait cursor is restored on every exit path, including errors.
	''' </summary>
	Private Sub SingleSpotGeneration(ByRef iOptWV As Integer, ByRef YobjV As Double, ByRef XobjV As Double)
		Dim IoptSp As Short
		
		On Error GoTo NonFinOM
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Dim DmYobj As Double
		Dim MsgEng As String
		Dim MsgJpn As String
		Dim iOptWV2 As Short
		Dim XDgri As Double
		Dim YDgri As Double
		Dim Xoffset As Double
		Dim Yoffset As Double
		Dim Xoffsetpup As Double
		Dim Yoffsetpup As Double
		Dim JLoop As Short
		Dim OKsw As Object
		Dim SideRay As Double
		Dim SphereFlag As Short
		Dim FindCoeff As Double
		
		MSPDobj = 1
		
		
		iOptWV2 = CShort(iOptWV)
		' DiffLimit(1) = 0.61*wavelength/NA. For example, WaveLen(1) 500 and ImgNA 0.1 give
		' 0.61*0.5/0.1 = 3.05.
		DiffLimit(1) = 0.61 * WaveLen(1) * 0.001 / ImgNA 'um

		' When the magnitude of Th(0) reaches 1.0E+08, YobjV is treated as a fraction of FANG and
		' converted to a ratio of tangents. For example, FANG 20 and YobjV 0.5 give 10 degrees and
		' tan10/tan20 ≈ 0.485.
		If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
			SideRay = FANG * YobjV
			If Math.Abs(SideRay) >= 90.0# Then
				If Language = "ENG" Then
					MsgBox("Field Angle must be less than 90Deg.", , DEFINI.AppName)
				Else
					MsgBox("90度以上の角度が指定されました", , DEFINI.AppName)
				End If
				GoTo NonFinOM
			End If
			SideRay = System.Math.Tan(SideRay * 3.14159265358979 / 180.0#) / System.Math.Tan(FANG * 3.14159265358979 / 180.0#)
			TempObjHtRate = SideRay
		End If
		
		
		' MSPDobj is set to 1 above, so this loop runs exactly once.
		For IoptSp = 1 To MSPDobj
			DmYobj = YobjV            '  --- Loop to the number of MultiSpotLight Ray Entered ---
			XDgri = 0.0#

			If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
				DmYobj = TempObjHtRate
				XDgri = 0.0#
			End If

			SPDcallFlag = 1
			FindCoeff = OptimSPDFunc2(IoptSp, DmYobj, XDgri, iOptWV2, JLoop)
			' A nonzero JLoop from OptimSPDFunc2 is treated as a failure to find the chief ray or
			' to pass rays through the system.
			If JLoop <> 0 Then
				If Language = "ENG" Then
					MsgEng = "Chief ray Not found For Field " & VB6.Format(DmYobj, "0.000") & ", "
					MsgEng = MsgEng & vbCrLf & "Or no rays transmitted through whole system."
					MsgBox(MsgEng, , DEFINI.AppName)
				Else
					MsgJpn = "物体高 " & VB6.Format(DmYobj, "0.000") & " に対する主光線を追跡できません。"
					MsgJpn = MsgJpn & vbCrLf & "あるいは全系透過光線が無い波長があります。"
					MsgBox(MsgJpn, , DEFINI.AppName)
				End If
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				GoTo NonFinOM
			End If
		Next IoptSp
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
		
NonFinOM: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Prepares the data for the AspG plot according to RayInterFace. Interface 3 uses the OPD
	''' setup and control option 2, and interfaces 5 and 51 use the PSF setup and option 4. It then
	''' closes this form and shows AspG.
	''' </summary>
	Private Sub SplineExe()
		
		DEFINI.AspD3data = 2
		
		If RayInterFace = 3 Then
			D3PlotSetOPD()
		ElseIf RayInterFace = 5 Then
			D3PlotSetPSF()
		ElseIf RayInterFace = 51 Then
			D3PlotSetPSF()
		End If
		
		Call CreateSplineD3Data()
		DEFINI.AspPNswitch = 0
		DEFINI.AspPlotFlag = 4
		
		If RayInterFace = 3 Then
			AspgControlOption = 2
		ElseIf RayInterFace = 5 Then
			AspgControlOption = 4
		ElseIf RayInterFace = 51 Then
			AspgControlOption = 4
		End If
		
		' This form closes before AspG opens. MIVIRO and LensDrawG stay disabled while AspG, owned by
		' MIVIRO, is kept on top.
		Me.Close()
		
		' Making AspG an owned form of MIVIRO keeps it above MIVIRO while MIVIRO is disabled.
		My.Forms.MIVIRO.AddOwnedForm(My.Forms.AspG)
		My.Forms.MIVIRO.Enabled = False
		
		My.Forms.AspG.TopMost = True
		My.Forms.MIVIRO.Enabled = False
		If LensDrawnFlag = 1 Then My.Forms.LensDrawG.Enabled = False
		My.Forms.AspG.Show()
		
	End Sub
	
	Private Sub Arg1Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Arg1Box.Click
		Arg1Box.SelectAll()
	End Sub
	
	
	Private Sub Arg1Box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Arg1Box.Enter
		' The text on entry is saved in Tag so that Escape in the KeyUp handler can restore it.
		Arg1Box.Tag = Arg1Box.Text
		Arg1Box.SelectAll()
	End Sub
	
	
	Private Sub Arg1Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Arg1Box.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Up and Down move focus to the neighbouring controls. Every other key is marked handled
		' here.
		If KeyCode = System.Windows.Forms.Keys.Up Then
			SPDwaveNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			ExeButton.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Enter normalises the text. Zero is written as 0.000000, magnitudes of at least 1e5 or below
	''' 1e-5 use scientific form (0.000001 becomes 1.000000E-06), and other values use six decimals
	''' (123.4 becomes 123.400000). The result is then padded to 16 characters by the "@" pattern.
	''' </summary>
	Private Sub Arg1Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Arg1Box.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ValTmp As Double
		
		Dim ScanKey As String
		
		ScanKey = Chr(KeyAscii)
		
		If ScanKey = vbCr Then
			TempText = ""
			ValTmp = Val(Arg1Box.Text)
			If ValTmp = 0 Then
				Arg1Box.Text = VB6.Format(ValTmp, "0.000000")
			ElseIf System.Math.Abs(ValTmp) >= 100000# Or System.Math.Abs(ValTmp) < 0.00001 Then 
				Arg1Box.Text = VB6.Format(ValTmp, "0.000000E+00")
			Else
				Arg1Box.Text = VB6.Format(ValTmp, "#####0.000000")
			End If
			Arg1Box.Text = VB6.Format(Arg1Box.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else
			' Other keys are passed to InpFloat with a width of 16 and then suppressed, so only
			' InpFloat's handling changes the box.
			Call InpFloat(Arg1Box, 16, ScanKey, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Arg1Box.SelectAll()
		End If
	End Sub
	
	Private Sub Arg1Box_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Arg1Box.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Arg1Box.Text = CStr(Arg1Box.Tag)
			Arg1Box.SelectAll()
		End If
	End Sub
	
	
	''' <summary>
	''' Applies the same formatting as the Enter key, so the value is normalised whenever focus
	''' leaves, even without pressing Enter.
	''' </summary>
	Private Sub Arg1Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Arg1Box.Leave
		Dim ValTmp As Double
		TempText = ""
		ValTmp = Val(Arg1Box.Text)
		If ValTmp = 0 Then
			Arg1Box.Text = VB6.Format(ValTmp, "0.000000")
		ElseIf System.Math.Abs(ValTmp) >= 100000# Or System.Math.Abs(ValTmp) < 0.00001 Then 
			Arg1Box.Text = VB6.Format(ValTmp, "0.000000E+00")
		Else
			Arg1Box.Text = VB6.Format(ValTmp, "#####0.000000")
		End If
		Arg1Box.Text = VB6.Format(Arg1Box.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	
	Private Sub Arg3Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Arg3Box.Click
		Arg3Box.SelectAll()
	End Sub
	
	
	Private Sub Arg3Box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Arg3Box.Enter
		
		Arg3Box.Tag = Arg3Box.Text
		Arg3Box.SelectAll()
	End Sub
	
	
	''' <summary>
	''' Focus targets depend on RayInterFace. Down and Up do nothing for interfaces outside 6, 61, 7
	''' and 51, and Left goes to whichever of option buttons 0 to 4 is checked.
	''' </summary>
	Private Sub Arg3Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Arg3Box.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Down Then
			If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
				ExeButton.Focus()
			ElseIf RayInterFace = 51 Then 
				ExeButton.Focus()
			End If
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
				Num3Box.Focus()
			ElseIf RayInterFace = 51 Then 
				SPDwaveNbrBox.Focus()
			End If
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 51 Or RayInterFace = 7 Then
				If OptionButton(0).Checked = True Then
					OptionButton(0).Focus()
				ElseIf OptionButton(1).Checked = True Then 
					OptionButton(1).Focus()
				ElseIf OptionButton(2).Checked = True Then 
					OptionButton(2).Focus()
				ElseIf OptionButton(3).Checked = True Then 
					OptionButton(3).Focus()
				ElseIf OptionButton(4).Checked = True Then 
					OptionButton(4).Focus()
				End If
			End If
		Else
			eventArgs.Handled = True
		End If
		
	End Sub
	
	''' <summary>
	''' Uses the same Enter formatting and InpFloat path as Arg1Box, with the same thresholds and
	''' 16-character width.
	''' </summary>
	Private Sub Arg3Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Arg3Box.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ValTmp As Double
		
		Dim ScanKey As String
		
		ScanKey = Chr(KeyAscii)
		
		If ScanKey = vbCr Then
			TempText = ""
			ValTmp = Val(Arg3Box.Text)
			If ValTmp = 0 Then
				Arg3Box.Text = VB6.Format(ValTmp, "0.000000")
			ElseIf System.Math.Abs(ValTmp) >= 100000# Or System.Math.Abs(ValTmp) < 0.00001 Then 
				Arg3Box.Text = VB6.Format(ValTmp, "0.000000E+00")
			Else
				Arg3Box.Text = VB6.Format(ValTmp, "#####0.000000")
			End If
			Arg3Box.Text = VB6.Format(Arg3Box.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else
			Call InpFloat(Arg3Box, 16, ScanKey, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Arg3Box.SelectAll()
		End If
	End Sub
	
	Private Sub Arg3Box_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Arg3Box.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Arg3Box.Text = CStr(Arg3Box.Tag)
			Arg3Box.SelectAll()
		End If
	End Sub
	
End Class
