' Writes the current lens design, held in the module's shared arrays, to file number 6 as text,
' and derives paraxial distances from a system matrix. Out330 writes a tagged record layout: a
' header, per-surface RTG/RIN/CLA blocks, per-surface optional records, then system, wavelength,
' plot and optimization settings. OutMos writes one of three shorter column layouts. The caller
' must open file 6 first, and the writers close it when they finish. Parax combines its matrix
' arguments with indices from Rn and the object distance Th(0).
Option Strict Off
Option Explicit On

Partial Module DEFINI


	Public Sub Out330()
		Dim j As Short
		Dim S As Short
		Dim r, a, R11, u As Double
		Dim Stname, TILNm, DECNm As String
		Dim K, ASpNm As String
		Dim GLnm As String
		Dim Wn As Short
		Const H As String = "0.0"
		Const i As String = "0.0"
		Const e As String = "0.0"

		' The header is read from the AspDataName control of the MIVIRO form, so that form must
		' exist. It is stored in shared LensHeadder, which OutMos also prints.
		LensHeadder = My.Forms.MIVIRO.Controls.Item("AspDataName").Text

		PrintLine(6, LensHeadder)
		' MiviroVtype is set before the header line, so the file records format 332.
		MiviroVtype = 332
		' The surface and wavelength counts come first so a reader knows how many RTG blocks and
		' RIN values follow.
		PrintLine(6, SPC(1), MiviroVtype, SPC(1), Msurf, SPC(1), Nwave)

		For j = 0 To Msurf
			r = Rd(j)
			a = Th(j)
			' An object distance of magnitude 1e8 or more is written as 1e15, the value Parax also
			' uses for infinity. For example, -2e8 becomes +1e15.
			If j = 0.0# And System.Math.Abs(a) >= 100000000.0# Then
				a = 1000000000000000.0#
			End If
			GLnm = GLname(j)


			' The trailing "0.0" from constant e fills a fixed last field.
			PrintLine(6, "RTG", SPC(1), j, SPC(1), r, SPC(1), a, SPC(1), GLnm, SPC(1), e)

			Print(6, "RIN")
			' All Nwave indices of a surface share one RIN line, and only the last one ends it.
			For S = 1 To Nwave
				If S = Nwave Then
					PrintLine(6, SPC(1), Rn(j, S))
				Else
					Print(6, SPC(1), Rn(j, S))
				End If
			Next 

			Stname = CAcom(j)
			R11 = Clap(j)
			u = Uclap(j)
			Wn = IClap(j)

			PrintLine(6, "CLA", SPC(1), R11, SPC(1), u, SPC(1), Wn, SPC(1), Stname, SPC(1), SPCom(j))
		Next j


		For j = 0 To Msurf
			' Conic and the four ASPV coefficients are written only when the conic is nonzero or
			' IASPV is 1.
			If Conic(j) <> 0.0# Or IASPV(j) = 1 Then
				ASpNm = "ASPH STD " & CStr(j)
				PrintLine(6, ASpNm, Conic(j), SPC(1), ASPV(j, 1), SPC(1), ASPV(j, 2), SPC(1), ASPV(j, 3), SPC(1), ASPV(j, 4))
			End If
			If COBS(j) <> 0.0# Then
				K = "COBS " & CStr(j)
				PrintLine(6, K, SPC(1), COBS(j))
			End If
			' A nonzero ITILT produces three lines: TAD, then DEC with two decenters, then TILT
			' with three angles.
			If ITILT(j) <> 0.0# Then
				TILNm = "TAD " & CStr(j)
				DECNm = "DEC " & CStr(j)
				PrintLine(6, TILNm, SPC(1), ITILT(j))
				PrintLine(6, DECNm, SPC(1), DEC(j, 1), SPC(1), DEC(j, 2))
				TILNm = "TILT " & CStr(j)
				PrintLine(6, TILNm, SPC(1), TILT(j, 1), SPC(1), TILT(j, 2), SPC(1), TILT(j, 3))
			End If
			' Pickup reference surfaces and coefficients are written when any of the three
			' coefficients is nonzero.
			If PickCoef(j, 1) <> 0.0# Or PickCoef(j, 2) <> 0.0# Or PickCoef(j, 3) <> 0.0# Then
				PrintLine(6, "PIKUP " & CStr(j), SPC(1), PickRefSurf(j, 1), SPC(1), PickRefSurf(j, 2), SPC(1), PickRefSurf(j, 3), SPC(1), PickCoef(j, 1), SPC(1), PickCoef(j, 2), SPC(1), PickCoef(j, 3))
			End If
			If iSolvCv(j) <> 0 Then
				PrintLine(6, "SLVCV " & CStr(j), SPC(1), CvSolV(j))
			End If
			If iSolvTh(j) <> 0 Then
				PrintLine(6, "SLVTH " & CStr(j), SPC(1), ThSolV(j))
			End If
		Next 

		PrintLine(6, "EMODE " & CStr(EvalMode))

		PrintLine(6, "APERT " & CStr(SysApertureSpec), SPC(1), SAY0, SPC(1), SAY1, SPC(1), ImgNA, SPC(1), ObjNA, SPC(1), FNBY)
		PrintLine(6, "FIELD " & CStr(SysFieldSpec), SPC(1), FANG, SPC(1), SCY0, SPC(1), SCY1, SPC(1), ImgHT)
		PrintLine(6, "BEMAG " & CStr(SysMag), SPC(1), SysObj, SPC(1), SysBack, SPC(1), SysFnp, SPC(1), SysSnp)
		PrintLine(6, "ASTOP " & CStr(ASTOP), SPC(1), IASTOP(1), SPC(1), IASTOP(2), SPC(1), EntPupil, SPC(1), ExtPupil)
		PrintLine(6, "RSPH IMG " & CStr(0))
		If IncidentTelecen <> 0 Then PrintLine(6, "Itelecen " & CStr(IncidentTelecen))
		' RaySpr appears only when AplanaticAiming differs from 1. Itelecen and RayAiming appear
		' only when nonzero, so a missing line implies that value.
		If AplanaticAiming <> 1 Then PrintLine(6, "RaySpr " & CStr(AplanaticAiming))
		If RayAiming <> 0 Then PrintLine(6, "RayAiming " & CStr(RayAiming))

		' Five wavelengths and weights are always written, whatever Nwave is.
		PrintLine(6, "WaveLen " & CStr(WaveLen(1)), WaveLen(2), WaveLen(3), WaveLen(4), WaveLen(5))
		PrintLine(6, "WaveWgt " & CStr(WaveWgt(1)), WaveWgt(2), WaveWgt(3), WaveWgt(4), WaveWgt(5))
		'
		If (GThNbr(1) > 0.0# Or GThNbr(2) > 0.0# Or GThNbr(3) > 0.0#) Then
			PrintLine(6, "ZMGRP " & CStr(GThNbr(1)), GThNbr(2), GThNbr(3))
		End If

		If DrawObjNbrV > 0.0# Then
			PrintLine(6, "DRAW OBJ", SPC(1), DrawObjNbrV, SPC(1), LenBeforeUsaved, SPC(1), LenAfterUsaved)
			For j = 1 To DrawObjNbrV
				PrintLine(6, "DRAW RAY", SPC(1), DrawObjYV(j), SPC(1), DrawObjXV(j), SPC(1), DrawRefVL(j), SPC(1), DrawRefVU(j), SPC(1), DrawTypV(j), SPC(1), DrawRaysNbrV(j))
			Next 
		End If

		' G6 limits each plot scale to six significant digits.
		PrintLine(6, "GRS1", SPC(1), SAscaleV.ToString("G6"), SPC(1), ASTscaleV.ToString("G6"), SPC(1), DISscaleV.ToString("G6"), SPC(1), COLscaleV.ToString("G6"), SPC(1), COMscaleV.ToString("G6"))
		'
		PrintLine(6, "GRS2", SPC(1), SpdPlotScale.ToString("G6"), SPC(1), SPDstepV.ToString("G6"), SPC(1), MTFfrqMax.ToString("G6"), SPC(1), MTFfrqInterval.ToString("G6"))

		' Each list is preceded by its count line and is written only when the count is positive.
		If Nvariab > 0.0# Then
			PrintLine(6, "NVARIAB", SPC(1), Nvariab)
			For j = 1 To Nvariab
				PrintLine(6, "VARIAB", SPC(1), VariabType(j), SPC(1), jVariab(j), SPC(1), VariabLo(j), SPC(1), VariabUp(j), SPC(1), VariabX(j), SPC(1), VariabDeriv(j))
			Next 
		End If
		If Nvigset > 0.0# Then
			PrintLine(6, "NVIGSET", SPC(1), Nvigset)
			For j = 1 To Nvigset
				PrintLine(6, "VIGSET", SPC(1), VigObjV(j), SPC(1), VigYLV(j), SPC(1), VigYUV(j), SPC(1), VigXUV(j), SPC(1), VigXUV(j))
			Next 
		End If
		If Noperand > 0.0# Then
			PrintLine(6, "NOPTELM", SPC(1), Noperand)
			For j = 1 To Noperand
				' H and i write two fixed "0.0" fields between the object and reference
				' coordinates.
				PrintLine(6, "OPTELM", SPC(1), OpeType(j), SPC(1), OpeObj(j), SPC(1), H, SPC(1), i, SPC(1), OpeRefY(j), SPC(1), OpeRefX(j), SPC(1), jsOpe(j), SPC(1), jeOpe(j), SPC(1), OpeTarget(j), SPC(1), OpeWeight(j), SPC(1), OpeElmt(j), OpeValue(j), OpeTgtMode(j))
			Next 
		End If
		FileClose(6)
	End Sub

	'  *---------------------------------------------------------------*
	Public Sub OutMos(ByRef Typ As Object)

		Dim j As Short
		Dim rdm, thm As Double
		Dim uclam, cobm As Double
		Dim rnm1, rnm2, rnm3 As Double

		On Error GoTo ErrorHandler

		' Typ selects the layout. Any value other than 0, 1 or 2 writes nothing and leaves file 6
		' open.
		If Typ = 0 Then

			' *****  version 02       ******
			PrintLine(6, LensHeadder)
			' Nwave is overwritten with 3, which changes the shared wavelength count for later
			' code.
			Nwave = 3
			PrintLine(6, Msurf, Nwave)

			For j = 0 To Msurf
				' WriteLine writes comma-delimited fields, unlike the space-separated Typ 1 and 2
				' layouts.
				WriteLine(6, Rd(j), Th(j), Rn(j, 1), Rn(j, 2), Rn(j, 3))
			Next 

			FileClose(6)

		ElseIf Typ = 1 Then 

			PrintLine(6, LensHeadder)
			Nwave = 3
			PrintLine(6, SPC(1), Msurf, SPC(1), Nwave)
			For j = 0 To Msurf
				rdm = Rd(j)
				thm = Th(j)
				' An index of 0 is written as 1.
				rnm1 = 1
				rnm2 = 1
				rnm3 = 1

				If Rn(j, 1) = 0.0# Then
				Else
					rnm1 = Rn(j, 1)
				End If
				If Rn(j, 2) = 0.0# Then
				Else
					rnm2 = Rn(j, 2)
				End If
				If Rn(j, 3) = 0.0# Then
				Else
					rnm3 = Rn(j, 3)
				End If

				' Only a positive thickness of 1e8 or more becomes 1e15 here, since thm's sign is
				' kept, unlike Out330's absolute test.
				If j = 0.0# And thm >= 1e+08 Then thm = 1000000000000000.0#

				PrintLine(6, SPC(1), j, SPC(1), rdm, SPC(1), thm, SPC(1), rnm1, SPC(1), rnm2, SPC(1), rnm3)
			Next j


			FileClose(6)

		ElseIf Typ = 2 Then 

			'  :Macro Text
			PrintLine(6, LensHeadder)
			Nwave = 3
			PrintLine(6, SPC(1), Msurf, SPC(1), Nwave)

			For j = 0 To Msurf
				rdm = Rd(j)
				thm = Th(j)
				If j = 0.0# And thm >= 100000000.0# Then thm = 1000000000000000.0#

				rnm1 = 1
				rnm2 = 1
				rnm3 = 1

				If Rn(j, 1) = 0.0# Then
				Else
					rnm1 = Rn(j, 1)
				End If

				If Rn(j, 2) = 0.0# Then
				Else
					rnm2 = Rn(j, 2)
				End If
				If Rn(j, 3) = 0.0# Then
				Else
					rnm3 = Rn(j, 3)
				End If

				uclam = Clap(j)
				cobm = COBS(j)

				' Typ 2 adds the clear aperture Clap and COBS as two extra columns.
				PrintLine(6, SPC(1), j, SPC(1), rdm, SPC(1), thm, SPC(1), rnm1, SPC(1), rnm2, SPC(1), rnm3, SPC(1), CStr(uclam), SPC(1), cobm)

			Next j


			FileClose(6)

		End If
		Exit Sub

ErrorHandler: 
		FileClose(6)
		' Errors 53 and 76 are the runtime's file-not-found and path-not-found codes. Any other
		' error shows its number.
		If Err.Number = 53 Then
			MsgBox("ﾌｧｲﾙが見つかりません｡(outmos)", MsgBoxStyle.OkOnly, AppName)
		ElseIf Err.Number = 76 Then 
			MsgBox("ﾊﾟｽが見つかりません｡(outmos)", MsgBoxStyle.OkOnly, AppName)
		Else
			MsgBox(("ﾌｧｲﾙｴﾗｰ #" & Err.Number & "(outmos)"), MsgBoxStyle.OkOnly, AppName)
		End If

	End Sub


	Public Sub Parax(ByRef fnpv As Object, ByRef snpv As Object, ByRef eflv As Object, ByRef ffv As Object, ByRef bfv As Object, ByRef Btv As Object, ByRef Betav As Object, ByRef A As Object, ByRef B As Object, ByRef C As Object, ByRef D As Object)
		Dim Aa, Bb, Cc, Dd As Double
		'
		'        (0)薄肉コーティングを仮定した結果をひとまず求める
		'
		fnpv = (1.0E+15)
		snpv = (1.0E+15)
		eflv = (1.0E+15)
		ffv = (1.0E+15)
		bfv = (1.0E+15)
		Btv = bfv
		If C <> 0 Then
			' Example: with A=1, B=0, C=-0.01, D=1 and indices 1, fnpv=0, snpv=0, eflv=100,
			' ffv=-100 and bfv=100.
			fnpv = (D - 1) / C / Rn(Msurf - 1, 1)
			snpv = (1 - A) / C / Rn(Msurf, 1)
			eflv = -Rn(Msurf - 1, 1) / C
			ffv = D / C
			bfv = -A / C
			Btv = bfv
		End If
		'
		' // 有限系のスリック
		'
		Aa = 1
		Cc = 0.0#
		If YugenFlag = 1 And (Th(0) <> 0.0#) Then
			' Cc is the inverse object distance. It stays 0 for an infinite object, and then Bb=A
			' and Dd=C.
			Cc = 1 / Th(0)
		End If
		' The matrix is applied to the ray vector (1, Cc).
		Bb = A * Aa + B * Cc
		Dd = C * Aa + D * Cc
		'
		'***********************************************************
		Btv = (1.0E+15)
		If Dd <> 0 Then
			' Btv is overwritten for every case. Continuing the example with Th(0)=200, Cc=0.005,
			' Bb=1, Dd=-0.005 and Btv=200; with Cc=0 it equals bfv.
			Btv = -Bb / Dd
		End If
		'***********************************************************
		If YugenFlag = 1 Then
			'  *********** 「 物体位置」が有限の時  *********************
			Betav = (1.0E+15)
			' In the example, Betav=-(200-0)/(200+0)=-1. When YugenFlag is not 1, Betav keeps the
			' caller's value.
			If (Th(0) + fnpv) <> 0 Then Betav = -(Btv - snpv) / (Th(0) + fnpv)
		End If

	End Sub


	Public Sub PrinOne(ByRef Moji As Object, ByRef startx As Object, ByRef cont As Object)
	End Sub


	Public Sub RadiusSet(ByRef Xr As Object, ByRef Yr As Object, ByRef R As Object)
	End Sub
End Module
