' Finds the paraxial cardinal points of the surfaces from i to j and then solves one conjugate
' pair (object distance, back distance, magnification and total length). It gets the A, B, C, D
' matrix from GaussEntPupil when Flag is -2 and from GaussA otherwise, and builds the node, focus
' and focal values from it. Flag then picks the input: -2 and -1 take a back distance, 0 takes a
' magnification, and 1 takes an object distance. The results go to the ByRef arguments and to row
' 0 of DataMemory.
Partial Module DEFINI
	Public Sub Nodp(ByRef i As Object, ByRef j As Object, ByRef Flag As Object, ByRef ValueIn As Object, ByRef ValueOut As Object, ByRef Fnode As Object, ByRef Bnode As Object, ByRef Ffocus As Object, ByRef Bfocus As Object, ByRef Focal As Object, ByRef Obj As Object, ByRef Back As Object, ByRef Tmag As Object, ByRef OiD As Object, ByRef ErFlg As Object)
		Dim m, n, o, t, e, h, s As Double
		Dim OpPar, AnchoPr, u, v, A, B, C, D As Double
		Dim l As Short
		Dim k As Short
		ErFlg = 0
		AnchoPr = 0
		For k = CShort(i) To CShort(j - 1)
			AnchoPr = AnchoPr + Th(k)
		Next k
		If Flag = -2 Then
			GaussEntPupil(i, j, 1, A, B, C, D)
		Else
			GaussA(i, j, 1, A, B, C, D)
		End If
		' Without C the focal values cannot be formed, so the routine flags an error and leaves
		' the outputs and DataMemory untouched.
		If C = 0 Then
			ErFlg = 1
			Exit Sub
		End If
		Fnode = (D - 1) / C * Rn(CInt(i - 1), 1)
		Bnode = (1 - A) / C * Rn(CInt(j), 1)
		Focal = -Rn(CInt(j), 1) / C
		Ffocus = D / C * Rn(CInt(i - 1), 1)
		Bfocus = -A / C * Rn(CInt(j), 1)
		If Flag = -2 Then
			If C <> 0 Then
				OpPar = -1.0E+15
				If ValueIn - Bnode <> 0 Then OpPar = 1 / Focal - 1 / (ValueIn - Bnode)
				OpPar = 1 / OpPar - Fnode
			Else
				h = 0
				For l = CShort(i) To CShort(j - 1)
					h = h + Th(l)
				Next l
				OpPar = -(ValueIn + h)
			End If
			ValueOut = OpPar
			Obj = ValueOut
			Back = ValueIn
			' If Obj+Fnode is zero, the 1.0E+15 factor replaces the division.
			Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) * 1.0E+15
			If Obj + Fnode <> 0 Then Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) / (Obj + Fnode)
			OiD = Obj + AnchoPr + Back
			Exit Sub
		End If
		If Flag = -1 Then
			If C <> 0 Then
				OpPar = 1 / Focal - 1 / (ValueIn - Bnode)
				OpPar = 1 / OpPar - Fnode
			Else
				h = 0
				For l = CShort(i) To CShort(j - 1)
					h = h + Th(l)
				Next l
				OpPar = -(ValueIn + h)
			End If
			ValueOut = OpPar
			Obj = ValueOut
			Back = ValueIn
			Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) * 1.0E+15
			If Obj + Fnode <> 0 Then Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) / (Obj + Fnode)
			OiD = Obj + AnchoPr + Back
		End If
		If Flag = 0 Then
			t = ValueIn
			If t = 0 Then
				e = 1.0E+15
				n = 0
				h = Focal + e
				s = Focal + n
				Obj = h - Fnode
				Back = s + Bnode
			Else
				' These are the Newtonian distances from the focal points. For example, Focal=50
				' and t=-1 give e=50 and n=50, so h and s are both 100.
				e = -Focal / t
				n = -Focal * t
				h = Focal + e
				s = Focal + n
				Obj = h - Fnode
				Back = s + Bnode
			End If
			Tmag = t
			OiD = Obj + AnchoPr + Back
		End If
		If Flag = 1 Then
			Obj = ValueIn
			m = 1
			o = 0
			If Obj <> 0 Then o = 1 / Obj
			' This traces the ray (1, 1/Obj) through the matrix. Back is where u meets zero; v=0
			' leaves it at 1.0E+15.
			u = A * m + B * o
			v = (C * m + D * o) / Rn(CInt(j), 1)
			ValueOut = 1.0E+15
			If v <> 0 Then ValueOut = -u / v
			Back = ValueOut
			Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) * 1.0E+15
			If Obj + Fnode <> 0 Then Tmag = -(Back - Bnode) * Rn(Msurf - 1, 1) / (Obj + Fnode)
			OiD = Obj + AnchoPr + Back
		End If
		' Flag -2 has already exited by this point, so only the other flags record their results
		' here.
		DataMemory(0, 1) = i
		DataMemory(0, 2) = j
		DataMemory(0, 3) = Fnode
		DataMemory(0, 4) = Bnode
		DataMemory(0, 5) = Ffocus
		DataMemory(0, 6) = Bfocus
		DataMemory(0, 7) = Focal
		DataMemory(0, 8) = Tmag
		DataMemory(0, 9) = Obj
		DataMemory(0, 10) = Back
		DataMemory(0, 11) = OiD
	End Sub
	
End Module
