' Builds the paraxial summary text for the main form and for the graph report, and computes
' paraxial 2x2 system matrices that place images, objects and the entrance pupil. Gauss,
' GaussEntPupil and GaussA start from a refraction at the first surface of a range, then fold one
' transfer-plus-refraction step per later surface into a running matrix A B C D, reading the
' shared tables Rn, cv and Th. GetBack, GetObj, GetEnt and GetObjBack reduce that matrix to a
' power and two offsets, (D-1)/C and (1-A)/C. They then apply the lens equation to convert between
' object and back distances. Results return through ByRef arguments or the module field EntPos.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Partial Module DEFINI
	
	
	Sub DispPxtMain()
		Dim titl1, titl2 As String
		Dim MojiData1, MojiData2 As String
		Dim nn As Short
		Dim r1 As Double
		
		
		My.Forms.MIVIRO.ParaxLabel.Visible = True
		If (Language = "ENG") Then
			titl1 = "E.F.L:"
		Else
			titl1 = "焦点距離:"
		End If
		' Exact zero keeps fixed notation, so it never reads as 0.0000E+00. Magnitudes of 1000 or
		' more, or below 0.001, switch to exponent form. For example, 12345.6 gives "1.2346E+04"
		' and 0.0005 gives "5.0000E-04", while 50 gives "50.0000". The same three-way rule is
		' repeated for every value below.
		If (SysEFL = 0) Then
			MojiData1 = VB6.Format(SysEFL, "0.0000")
		ElseIf (Abs(SysEFL) >= 1000 Or Abs(SysEFL) < 0.001) Then 
			MojiData1 = VB6.Format(SysEFL, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(SysEFL, "0.0000")
		End If
		' The formatted focal length is kept in MojiEfl so other code can reuse it; DispPxtGrep
		' does not set it.
		MojiEfl = MojiData1
		titl1 = titl1 & MojiData1 & "  "
		
		' Exactly one aperture quantity is shown, chosen by SysApertureSpec 1 to 4, and its label
		' follows Language.
		If (SysApertureSpec = 1) Then
			r1 = SAY1
			If (Language = "ENG") Then
				titl2 = "Ent Beam Rad:"
			Else
				titl2 = "入射光束半径:"
			End If
		ElseIf (SysApertureSpec = 2) Then 
			r1 = ObjNA
			If (Language = "ENG") Then
				titl2 = "Object N.A.:"
			Else
				titl2 = "物体側N.A.:"
			End If
		ElseIf (SysApertureSpec = 3) Then 
			r1 = ImgNA
			If (Language = "ENG") Then
				titl2 = "Image N.A.:"
			Else
				titl2 = "像側N.A.:"
			End If
		ElseIf (SysApertureSpec = 4) Then 
			r1 = FNBY
			If (Language = "ENG") Then
				titl2 = "Work F#:"
			Else
				titl2 = "有効F#:"
			End If
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & "  "
		
		' The field value is chosen the same way by SysFieldSpec 1 to 3, and the line ends with
		' vbCrLf so magnification and wavelengths form a second line.
		If (SysFieldSpec = 1) Then
			r1 = FANG
			If (Language = "ENG") Then
				titl2 = "Field(deg):"
			Else
				titl2 = "半画角(度):"
			End If
		ElseIf (SysFieldSpec = 2) Then 
			r1 = SCY0
			If (Language = "ENG") Then
				titl2 = "Obj High:"
			Else
				titl2 = "物体高:"
			End If
		ElseIf (SysFieldSpec = 3) Then 
			r1 = ImgHT
			If (Language = "ENG") Then
				titl2 = "Image High:"
			Else
				titl2 = "ガウス像高:"
			End If
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & vbCrLf
		
		r1 = SysMag
		If (Language = "ENG") Then
			titl2 = "Mag.:"
		Else
			titl2 = "横倍率:"
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & "  "
		
		If (Language = "ENG") Then
			titl2 = "WVL:"
		Else
			titl2 = "波長:"
		End If
		titl1 = titl1 & titl2
		' Wavelengths are appended in table order from 1 to Nwave, each with five decimals; if
		' Nwave is below 1 the label stands alone.
		For nn = 1 To Nwave
			MojiData2 = VB6.Format(WaveLen(nn), "0.00000")
			titl1 = titl1 & " " & MojiData2
		Next nn
		My.Forms.MIVIRO.ParaxLabel.Text = titl1
	End Sub
	
	''' <summary>
	''' Builds the same text as DispPxtMain for the graph report, but puts LensHeadder on its own
	''' first line and indents each following line by one space.
	''' </summary>
	Sub DispPxtGrep()
		Dim titl1, titl2 As String
		Dim MojiData1, MojiData2 As String
		Dim nn As Short
		Dim r1 As Double
		
		
		My.Forms.GraphReport.ParaxText.Visible = True
		titl1 = " " & LensHeadder & vbCrLf
		If (Language = "ENG") Then
			titl2 = " E.F.L:"
		Else
			titl2 = " 焦点距離:"
		End If
		titl1 = titl1 & titl2
		If (SysEFL = 0) Then
			MojiData1 = VB6.Format(SysEFL, "0.0000")
		ElseIf (Abs(SysEFL) >= 1000 Or Abs(SysEFL) < 0.001) Then 
			MojiData1 = VB6.Format(SysEFL, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(SysEFL, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & "  "
		
		If (SysApertureSpec = 1) Then
			r1 = SAY1
			If (Language = "ENG") Then
				titl2 = "Ent Beam Rad:"
			Else
				titl2 = "入射光束半径:"
			End If
		ElseIf (SysApertureSpec = 2) Then 
			r1 = ObjNA
			If (Language = "ENG") Then
				titl2 = "Object N.A.:"
			Else
				titl2 = "物体側N.A.:"
			End If
		ElseIf (SysApertureSpec = 3) Then 
			r1 = ImgNA
			If (Language = "ENG") Then
				titl2 = "Image N.A.:"
			Else
				titl2 = "像側N.A.:"
			End If
		ElseIf (SysApertureSpec = 4) Then 
			r1 = FNBY
			If (Language = "ENG") Then
				titl2 = "Work F#:"
			Else
				titl2 = "有効F#:"
			End If
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & "  "
		
		If (SysFieldSpec = 1) Then
			r1 = FANG
			If (Language = "ENG") Then
				titl2 = "Field(deg):"
			Else
				titl2 = "半画角(度):"
			End If
		ElseIf (SysFieldSpec = 2) Then 
			r1 = SCY0
			If (Language = "ENG") Then
				titl2 = "Obj High:"
			Else
				titl2 = "物体高:"
			End If
		ElseIf (SysFieldSpec = 3) Then 
			r1 = ImgHT
			If (Language = "ENG") Then
				titl2 = "Image High:"
			Else
				titl2 = "ガウス像高:"
			End If
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & vbCrLf
		
		r1 = SysMag
		If (Language = "ENG") Then
			titl2 = " Mag.:"
		Else
			titl2 = " 横倍率:"
		End If
		titl1 = titl1 & titl2
		If (r1 = 0) Then
			MojiData1 = VB6.Format(r1, "0.0000")
		ElseIf (Abs(r1) >= 1000 Or Abs(r1) < 0.001) Then 
			MojiData1 = VB6.Format(r1, "0.0000E+00")
		Else
			MojiData1 = VB6.Format(r1, "0.0000")
		End If
		titl1 = titl1 & MojiData1 & "  "
		
		If (Language = "ENG") Then
			titl2 = "WVL:"
		Else
			titl2 = "波長:"
		End If
		titl1 = titl1 & titl2
		For nn = 1 To Nwave
			MojiData2 = VB6.Format(WaveLen(nn), "0.00000")
			titl1 = titl1 & " " & MojiData2
		Next nn
		My.Forms.GraphReport.ParaxText.Text = titl1
	End Sub
	
	
	Sub DispOne(ByRef Object_Renamed As System.Windows.Forms.Control, ByRef Moji As Object, ByRef startx As Object, ByRef cont As Object)
		
	End Sub
	
	
	Sub DispOneForm(ByRef Object1 As Form, ByRef Moji As Object, ByRef startx As Object, ByRef cont As Object)
		
	End Sub
	
	''' <summary>
	''' Multiplies the step matrix [[1, Th(j)/Rn(j)], [be, 1+a2*be]] onto the left of the running
	''' matrix for each surface after jstat, so A B C D map an entering height and reduced slope to
	''' the values after surface jend. Each step has determinant 1. The first refraction always
	''' takes Rn(0,1) as the incident index, and column 1 of Rn is used throughout. When jstat
	''' equals jend, the loop is empty and only that refraction remains.
	''' </summary>
	Sub Gauss(ByRef jstat As Object, ByRef jend As Object, ByRef A As Object, ByRef B As Object, ByRef C As Object, ByRef D As Object)
		Dim j As Short
		Dim a0, b0, a1, b1, a2, b2, be, ab As Double
		
		A = 1.0# : B = 0.0#
		C = -(Rn(jstat, 1) - Rn(0, 1)) * cv(jstat)
		D = 1.0#
		
		For j = jstat To jend - 1 Step 1
			b2 = 1
			a2 = Th(j) / Rn(j, 1)
			be = -(Rn(j + 1, 1) - Rn(j, 1)) * cv(j + 1)
			
			ab = a2 * be + 1
			
			a0 = b2 * A + a2 * C
			b0 = b2 * B + a2 * D
			a1 = be * A + ab * C
			b1 = be * B + ab * D
			
			A = a0 : B = b0 : C = a1 : D = b1
		Next j
	End Sub
	
	
	''' <summary>
	''' Same product as Gauss, but it reads column n of Rn, uses Rn(jstat-1,n) as the incident
	''' index, and treats the index after surface jend as 1.
	''' </summary>
	Sub GaussEntPupil(ByRef jstat As Object, ByRef jend As Object, ByRef n As Object, ByRef A As Object, ByRef B As Object, ByRef C As Object, ByRef D As Object)
		Dim j As Short
		Dim a0, b0, a1, b1, a2, b2, be, ab, con As Double
		A = 1.0# : B = 0.0#
		C = -(Rn(jstat, n) - Rn(jstat - 1, n)) * cv(jstat)
		D = 1.0#
		
		For j = jstat To jend - 1 Step 1
			b2 = 1
			a2 = Th(j) / Rn(j, n)
			'all the ray trace is made by CLS
			con = Rn(j + 1, n)
			' Only the last step substitutes 1 for the following index, so the final refraction
			' exits into index 1.
			If (j = jend - 1) Then con = 1
			be = -(con - Rn(j, n)) * cv(j + 1)
			If (j = jend - 1) And (con <> 1) Then be = 0
			
			ab = a2 * be + 1
			
			
			a0 = b2 * A + a2 * C
			b0 = b2 * B + a2 * D
			a1 = be * A + ab * C
			b1 = be * B + ab * D
			
			A = a0 : B = b0 : C = a1 : D = b1
		Next j
	End Sub
	
	''' <summary>
	''' Same as GaussEntPupil, except that the real index Rn(j+1,n) is kept for every step,
	''' including the last.
	''' </summary>
	Sub GaussA(ByRef jstat As Object, ByRef jend As Object, ByRef n As Object, ByRef A As Object, ByRef B As Object, ByRef C As Object, ByRef D As Object)
		Dim j As Short
		Dim a0, b0, a1, b1, a2, b2, be, ab, con As Double
		A = 1.0# : B = 0.0#
		C = -(Rn(jstat, n) - Rn(jstat - 1, n)) * cv(jstat)
		D = 1.0#
		
		For j = jstat To jend - 1 Step 1
			b2 = 1
			a2 = Th(j) / Rn(j, n)
			con = Rn(j + 1, n)
			be = -(con - Rn(j, n)) * cv(j + 1)
			
			ab = a2 * be + 1
			
			
			a0 = b2 * A + a2 * C
			b0 = b2 * B + a2 * D
			a1 = be * A + ab * C
			b1 = be * B + ab * D
			
			A = a0 : B = b0 : C = a1 : D = b1
		Next j
	End Sub
	
	
	''' <summary>
	''' Returns in Back the distance past surface j at which the image of an object at distance Obj
	''' forms. A ray entering at height 1 with zero slope leaves with height a and slope c, so it
	''' meets the axis at -a/c. If c is zero, Back falls back to -tt-Obj.
	''' </summary>
	Sub GetBack(ByRef i As Object, ByRef j As Object, ByRef Obj As Object, ByRef tt As Object, ByRef Back As Object)
		
		Dim a, b, c, d, f, g, x, y As Double
		
		Call Gauss(i, j, a, b, c, d)
		If (c = 0) Then
			x = -tt - Obj
		Else
			x = -a / c
			' An Obj of 0 or of 1E8 and above is treated as infinite, so the -a/c focus is kept.
			' For example, a=1, b=0, c=-0.1, d=1 gives g=0.1 with both offsets zero, and Obj=20
			' yields x = 1/(0.1-1/20) = 20.
			If (Obj <> 0 And Obj < 100000000.0#) Then
				g = -c
				y = (d - 1) / c
				f = (1 - a) / c
				x = f + 1 / (g - 1 / (Obj + y))
			End If
		End If
		Back = x
	End Sub
	
	
	''' <summary>
	''' Images the stop back through surfaces 1 to Nstop-1 and stores the resulting position in
	''' EntPos. Nstop must be at least 2 so that Th(Nstop-1) exists.
	''' </summary>
	Sub GetEnt()
		
		Dim ii, jj As Short
		Dim ttl, t1, e, f, g, u, v, x, y, z As Double
		
		Call CalcTTL(ttl, 1, Nstop - 1)
		t1 = Th(Nstop - 1)
		
		ii = 1 : jj = Nstop - 1
		
		If (ii <> jj) Then
			Call Gauss(ii, jj, e, f, g, z)
			If (g <> 0) Then
				x = -1 / g
				y = (z - 1) / g
				f = (1 - e) / g
				u = t1
				' The lens equation is applied in reverse, using t1 measured from the rear offset
				' f. For example, g=-0.1, e=z=1 and t1=5 give v = 1/10-1/5 = -0.1, so EntPos =
				' -10.
				v = 1 / x - 1 / (u - f)
				v = 1 / v - y
			Else
				u = t1
				v = -(u + ttl)
			End If
		Else
			u = t1
			v = -u
		End If
		EntPos = v
	End Sub
	
	
	''' <summary>
	''' Inverts GetBack: given Back, it returns the object distance that images there. The same
	''' matrix with Back=20 gives v = 0.1-1/20 = 0.05, so Obj=20, matching the GetBack example. The
	''' tt argument is not read.
	''' </summary>
	Sub GetObj(ByRef i As Object, ByRef j As Object, ByRef Obj As Object, ByRef Back As Object, ByRef tt As Object)
		
		Dim e, f, g, u, v, w, x, y, z, zz As Double
		
		If (i <> j) Then
			Call Gauss(i, j, e, f, g, z)
			If (g <> 0) Then
				x = -1 / g
				y = (z - 1) / g
				w = (1 - e) / g
				u = Back
				v = 1 / x - 1 / (u - w)
				v = 1 / v - y
			Else
				u = Back
				Call CalcTTLA(zz, i, j)
				v = -(u + zz)
			End If
		Else
			u = Back
			v = -u
		End If
		Obj = v
	End Sub
	
	
	''' <summary>
	''' Finds Obj such that Obj plus its GetBack image distance equals OiD-tt, by solving Obj^2 +
	''' b*Obj + g = 0 built from the power c and offsets d and f. For example, c=0.1 with zero
	''' offsets and e=80 gives b=-80 and g=800, with roots 68.28 and 11.72, which are swapped object
	''' and back pairs.
	''' </summary>
	Sub GetObjBack(ByRef i As Object, ByRef j As Object, ByRef OiD As Object, ByRef tt As Object, ByRef Obj As Object, ByRef Back As Object, ByRef ZtestType As Object, ByRef SqrErr As Object)
		Dim b, c, d, e, f, g As Double
		SqrErr = 0
		Call Gauss(i, j, e, f, g, d)
		d = (d - 1) / g
		f = (1 - e) / g
		c = -g
		e = OiD - tt
		b = d - e + f
		g = -(e + d - f) / c
		g = d * (f - e) - g
		d = b * b - 4 * g
		' A negative discriminant flags SqrErr=999 and leaves Obj and Back unchanged. ZtestType 1
		' or 2 picks the larger or smaller root.
		If (d < 0) Then
			SqrErr = 999
		Else
			If (ZtestType = 1) Then Obj = (-b + Sqrt(d)) / 2
			If (ZtestType = 2) Then Obj = (-b - Sqrt(d)) / 2
			Back = e - Obj
		End If
	End Sub
End Module
