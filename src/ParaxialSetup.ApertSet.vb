' Fills the form's aperture fields from whichever quantity the user chose to specify, selected by
' tempSysApertureSpec: 1 starts from the beam radius shown in EntBeamRad (tempSAY1), 2 from the
' object NA, 3 from the image NA, 4 from the working f-number (tempFNBY). Each branch derives the
' remaining values from that input and the system values tempSysObj, tempSysMag, tempSysBack and
' tempEntPupil. Each result is written to its text box and also stored back in the matching temp
' field, which the later steps of the same branch read. Every displayed number is formatted the
' same way: exponent form when its magnitude is at least 100000 or below 0.00001, six fixed
' decimals otherwise, then right-aligned to 16 characters.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class ParaxialSetup
	Inherits System.Windows.Forms.Form
	
	Private Sub ApertSet()
		'
		'***********************************************************************
		'**     SUBROUTINE:   ApertSet
		'**     DATE WRITTEN: 12 August 1987
		'**     LAST REVISED: 17 October 1988
		'**
		'**     SUBROUTINES:  ArcSin
		'**
		'**     PURPOSE:      To set up the ParaxialSetup Form for the user to
		'**                   make the desired aperture specification.
		'**
		'**     CALLING SEQUENCE:  Call ApertSet
		'**
		'**     I/O:  None
		'**
		'**     ERROR HANDLER: None
		'***********************************************************************
		'
		Dim Temp As Object
		Dim PupilLoc As Double
		'
		If (tempSysApertureSpec = 0) Then tempSysApertureSpec = 1
		If tempSysApertureSpec = 1 Then
			' Scales the radius by (tempSysObj + tempEntPupil) / tempSysObj, e.g. tempSAY1 5,
			' tempSysObj -100, tempEntPupil 20 gives 5 * -80 / -100 = 4; the next line forces the
			' sign positive.
			PupilLoc = tempSysObj + tempEntPupil
			tempSAY0 = tempSAY1 * PupilLoc / tempSysObj
			If (tempSAY0 < 0.000000!) Then tempSAY0 = -tempSAY0
			' Object NA is |sin(atan(radius / object distance))|; for 5 / -100 that is about
			' 0.049938.
			Temp = Math.Abs(Math.Sin(Math.Atan(tempSAY1 / tempSysObj)))
			' For example, 0.049938 displays as "0.049938" while 0.000002 displays as
			' "2.000000E-06".
			If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
				ObjectNA.Text = VB6.Format(Temp, "0.000000E+00")
			Else
				ObjectNA.Text = VB6.Format(Temp, "#####0.000000")
			End If
			' Each '@' placeholder holds one character, so the already formatted text is
			' right-aligned in a 16-character field.
			ObjectNA.Text = VB6.Format(ObjectNA.Text, "@@@@@@@@@@@@@@@@")
			tempObjNA = Temp
			' A nonzero magnification gives image NA as object NA over magnification; otherwise
			' the radius is divided by (tempSysBack - tempSysFnp).
			If tempSysMag <> 0.0# Then
				Temp = Math.Abs(tempObjNA / tempSysMag)
			Else
				Temp = Math.Abs(tempSAY1 / (tempSysBack - tempSysFnp))
			End If
			If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
				ImageNA.Text = VB6.Format(Temp, "0.000000E+00")
			Else
				ImageNA.Text = VB6.Format(Temp, "#####0.000000")
			End If
			ImageNA.Text = VB6.Format(ImageNA.Text, "@@@@@@@@@@@@@@@@")
			tempImgNA = Temp
			' Working f-number is 1 / (2 * image NA), e.g. NA 0.125 gives 4.
			Temp = 1 / (2 * tempImgNA)
			If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
				WorkFnbr.Text = VB6.Format(Temp, "0.000000E+00")
			Else
				WorkFnbr.Text = VB6.Format(Temp, "#####0.000000")
			End If
			WorkFnbr.Text = VB6.Format(WorkFnbr.Text, "@@@@@@@@@@@@@@@@")
			tempFNBY = Temp
		Else
			If tempSysApertureSpec = 2 Then
				' Mode 2 runs the other way from mode 1: the beam radius is rebuilt from the
				' entered object NA through ArcSin and tangent, times the object distance.
				Temp = Math.Abs(tempSysObj * Math.Tan(ArcSin(tempObjNA)))
				If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
					EntBeamRad.Text = VB6.Format(Temp, "0.000000E+00")
				Else
					EntBeamRad.Text = VB6.Format(Temp, "#####0.000000")
				End If
				EntBeamRad.Text = VB6.Format(EntBeamRad.Text, "@@@@@@@@@@@@@@@@")
				tempSAY1 = Temp
				PupilLoc = tempSysObj + tempEntPupil
				tempSAY0 = tempSAY1 * PupilLoc / tempSysObj
				If (tempSAY0 < 0.000000!) Then tempSAY0 = -tempSAY0
				If tempSysMag <> 0.0# Then
					Temp = Math.Abs(tempObjNA / tempSysMag)
				Else
					Temp = Math.Abs(tempSAY1 / (tempSysBack - tempSysFnp))
				End If
				If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
					ImageNA.Text = VB6.Format(Temp, "0.000000E+00")
				Else
					ImageNA.Text = VB6.Format(Temp, "#####0.000000")
				End If
				ImageNA.Text = VB6.Format(ImageNA.Text, "@@@@@@@@@@@@@@@@")
				tempImgNA = Temp
				Temp = 1 / (2 * tempImgNA)
				If Temp < 0 Then Temp = Math.Abs(Temp)
				If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
					WorkFnbr.Text = VB6.Format(Temp, "0.000000E+00")
				Else
					WorkFnbr.Text = VB6.Format(Temp, "#####0.000000")
				End If
				WorkFnbr.Text = VB6.Format(WorkFnbr.Text, "@@@@@@@@@@@@@@@@")
				tempFNBY = Temp
			Else
				If tempSysApertureSpec = 3 Then
					' Both arms compute the same product, so zero magnification yields 0, shown as
					' "0.000000E+00" because it is below 0.00001, and ObjectNA is disabled.
					If tempSysMag <> 0.0# Then
						Temp = Math.Abs(tempSysMag * tempImgNA)
						ObjectNA.Enabled = True
					Else
						Temp = Math.Abs(tempSysMag * tempImgNA)
						ObjectNA.Enabled = False
					End If
					If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
						ObjectNA.Text = VB6.Format(Temp, "0.000000E+00")
					Else
						ObjectNA.Text = VB6.Format(Temp, "#####0.000000")
					End If
					ObjectNA.Text = VB6.Format(ObjectNA.Text, "@@@@@@@@@@@@@@@@")
					tempObjNA = Temp
					' With zero magnification the radius comes from the image NA and (tempSysBack
					' - tempSysSnp) instead of the object distance.
					If (tempSysMag <> 0.0#) Then
						Temp = Math.Abs(tempSysObj * Math.Tan(ArcSin(tempObjNA)))
					Else
						Temp = Math.Abs(Math.Tan(ArcSin(tempImgNA)) * (tempSysBack - tempSysSnp))
					End If
					If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
						EntBeamRad.Text = VB6.Format(Temp, "0.000000E+00")
					Else
						EntBeamRad.Text = VB6.Format(Temp, "#####0.000000")
					End If
					EntBeamRad.Text = VB6.Format(EntBeamRad.Text, "@@@@@@@@@@@@@@@@")
					tempSAY1 = Temp
					PupilLoc = tempSysObj + tempEntPupil
					tempSAY0 = tempSAY1 * PupilLoc / tempSysObj
					If (tempSAY0 < 0.000000!) Then tempSAY0 = -tempSAY0
					' The f-number follows directly from the entered image NA.
					Temp = Math.Abs(1 / (2 * tempImgNA))
					If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
						WorkFnbr.Text = VB6.Format(Temp, "0.000000E+00")
					Else
						WorkFnbr.Text = VB6.Format(Temp, "#####0.000000")
					End If
					WorkFnbr.Text = VB6.Format(WorkFnbr.Text, "@@@@@@@@@@@@@@@@")
					tempFNBY = Temp
				Else
					If tempSysApertureSpec = 4 Then
						' Mode 4 inverts the f-number rule: F/4 gives image NA 1 / 8 = 0.125.
						Temp = 1 / (2 * tempFNBY)
						If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
							ImageNA.Text = VB6.Format(Temp, "0.000000E+00")
						Else
							ImageNA.Text = VB6.Format(Temp, "#####0.000000")
						End If
						ImageNA.Text = VB6.Format(ImageNA.Text, "@@@@@@@@@@@@@@@@")
						tempImgNA = Temp
						If (tempSysMag <> 0.0#) Then
							Temp = Math.Abs(tempSysMag * tempImgNA)
							ObjectNA.Enabled = True
						Else
							Temp = Math.Abs(tempSysMag * tempImgNA)
							ObjectNA.Enabled = False
						End If
						If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
							ObjectNA.Text = VB6.Format(Temp, "0.000000E+00")
						Else
							ObjectNA.Text = VB6.Format(Temp, "#####0.000000")
						End If
						ObjectNA.Text = VB6.Format(ObjectNA.Text, "@@@@@@@@@@@@@@@@")
						tempObjNA = Temp
						If (tempSysMag <> 0.0#) Then
							Temp = Math.Abs(tempSysObj * Math.Tan(ArcSin(tempObjNA)))
						Else
							Temp = Math.Abs(Math.Tan(ArcSin(tempImgNA)) * (tempSysBack - tempSysSnp))
						End If
						' A zero radius is shown as "0.000000" rather than in exponent form.
						If Temp = 0.0# Then
							EntBeamRad.Text = VB6.Format(Temp, "#####0.000000")
						Else
							If Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
								EntBeamRad.Text = VB6.Format(Temp, "0.000000E+00")
							Else
								EntBeamRad.Text = VB6.Format(Temp, "#####0.000000")
							End If
						End If
						EntBeamRad.Text = VB6.Format(EntBeamRad.Text, "@@@@@@@@@@@@@@@@")
						tempSAY1 = Temp
						' tempSAY0 is derived last so it reflects the radius just computed.
						PupilLoc = tempSysObj + tempEntPupil
						tempSAY0 = tempSAY1 * PupilLoc / tempSysObj
						If (tempSAY0 < 0.000000!) Then tempSAY0 = -tempSAY0
					End If
				End If
			End If
		End If
		'
	End Sub
End Class
