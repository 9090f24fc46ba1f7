' Validates a requested optimization operand against the current optical-system settings. If every
' check passes, it appends the operand to the shared OptimizeCom operand arrays and computes its
' starting contribution. AddOperand uses the first three letters of the type code to decide
' whether an object point and ray coordinates apply, then checks surface numbers, wavelength
' numbers, grid or ray counts and field limits per type. On the first failed check it shows an
' English or Japanese message, chosen by ComAnalysis.Language, and returns. It then refuses a
' duplicate of an existing operand with the same target mode; which fields make two operands the
' same depends on the type. Only after all that does it grow every parallel array by one, fill the
' new slot, call OperandFunc for the element value and derive the merit value from the target
' mode, target and weight.
Partial Friend Class Operands
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' All parameters are ByRef but are only read, never assigned, so the caller's variables come
	''' back unchanged. vTypeTempQ must be the exact seven-character type code, padded with a
	''' trailing space where the name is six letters ("SYSLEN "). Without the padding, none of the
	''' exact comparisons below match and the type-specific checks are skipped.
	''' </summary>
	Private Sub AddOperand(ByRef vTypeTempQ As String, ByRef FobYQ As Double, ByRef RefYQ As Double, ByRef RefXQ As Double, ByRef jsQ As Short, ByRef jeQ As Short, ByRef vtargetQ As Double, ByRef vweightQ As Double, ByRef vTgtModeQ As String)
		Dim i As Short, h As Short
		Dim Fob, RefY, RefX As Double
		Dim vtype As String = ""
		' s and hc02 become jsOpe and jeOpe of the new entry. Their meaning depends on the type:
		' start and end surface for SYSLEN, wavelength number and aperture grid division for
		' SPDRAD, wavelength number and ray count for the fan types, and surface for the ray
		' types. Types that set neither store 0 in both.
		Dim s, hc02 As Short
		
		Dim v1, v2, v3 As Double
		
		' vElement starts at 0 and holds whatever OperandFunc leaves in it; that value becomes the
		' stored element value.
		Dim vtarget, vweight, vElement As Double
		Dim vTgtMode As String
		Dim b, c As String
		' Jtemp classifies the type by prefix: 1 for CH_, 2 for RAY, 3 for SPD, 4 for YFA or XFA,
		' 5 for ROB, and 0 for anything else, such as the SYS types.
		Dim Jtemp As Short = 0
		
		Jtemp = 0
		
		' The capacity check comes first, so a full list is refused before any other input is
		' looked at. The focus goes back to the type combo box. Noperand equal to MaxOperand
		' already counts as full.
		If OptimizeCom.Noperand >= OptimizeCom.MaxOperand Then
			' Any Language value other than "ENG" gets the Japanese text; the same rule holds for
			' every message below.
			If ComAnalysis.Language = "ENG" Then
				c = "Number of elements exceeds the maximum limit (" & CStr(OptimizeCom.MaxOperand) & ")."
			Else
				c = "要素数が制限(" & CStr(OptimizeCom.MaxOperand) & ")を超えるので追加できません"
			End If
			MsgBox(c,  , DEFINI.AppName)
			OpeTypComboBox.Focus()
			Exit Sub
		End If
		
		vtype = vTypeTempQ
		
		' Only the first three characters of the type select the category. c is reused later
		' purely as message text.
		b = Mid(vtype, 1, 3)
		c = Mid(vtype, 4, 3)
		
		If b = "CH_" Then
			Jtemp = 1
		ElseIf b = "RAY" Then 
			Jtemp = 2
		ElseIf b = "SPD" Then 
			Jtemp = 3
		ElseIf b = "YFA" Or b = "XFA" Then 
			Jtemp = 4
		ElseIf b = "ROB" Then 
			Jtemp = 5
		End If
		
		' Only categories 1 to 4 take an object point. For SYS and ROBUST operands Fob stays 0,
		' which is what gets stored in OpeObj and compared in the duplicate checks.
		If 0 < Jtemp And Jtemp < 5 Then
			Fob = FobYQ
		End If
		
		If 0 < Jtemp And Jtemp < 5 Then
			' The field-angle limit applies only when RayAiming is 1 and Th(0) has magnitude of at
			' least 1e8. The angle is the object fraction times FANG; for example, FANG 30 with
			' Fob 2.5 gives 75 and passes, while Fob 3 gives 90 and is refused.
			If ComAnalysis.RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000# Then
				v1 = ComAnalysis.FANG * Fob
				If System.Math.Abs(v1) >= 90 Then
					If ComAnalysis.Language = "ENG" Then
						c = "Field Angle must be less than 90deg."
						MsgBox(c,  , DEFINI.AppName)
					Else
						MsgBox("90度以上の角度が指定されました",  , DEFINI.AppName)
					End If
					Exit Sub
				End If
				v1 = System.Math.Tan(v1 * 3.14159265358979 / 180) / System.Math.Tan(ComAnalysis.FANG * 3.14159265358979 / 180)
			End If
		End If
		
		' Only RAY-prefixed operands take RefY and RefX as a ray position here; the fan types read
		' the same inputs further down with a different meaning.
		If Jtemp = 2 Then
			RefY = RefYQ
			RefX = RefXQ
		End If
		
		' With RayAiming 1, a RAY operand's coordinates must lie within the unit circle. For
		' example, (0.8, 0.7) gives sqrt(0.64 + 0.49) ≈ 1.063 and is refused, while (0.6, 0.8)
		' gives exactly 1.0 and passes.
		If ComAnalysis.RayAiming = 1 Then
			If Jtemp = 2 Then
				v2 = System.Math.Sqrt(System.Math.Pow(RefY, 2) + System.Math.Pow(RefX, 2))
				If v2 > 1 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .",  , DEFINI.AppName)
					Else
						MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。",  , DEFINI.AppName)
					End If
					Exit Sub
				End If
			End If
		End If
		
		' For YFA and XFA fan operands, RefY and RefX are the lower and upper bounds of the fan,
		' not a point.
		If Jtemp = 4 Then
			RefY = RefYQ
			RefX = RefXQ
			
			' Despite the message wording, each bound is tested on its own against magnitude 1, so
			' -1 and 1 together pass.
			If ComAnalysis.RayAiming = 1 Then
				If System.Math.Abs(RefY) > 1 Or System.Math.Abs(RefX) > 1 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .",  , DEFINI.AppName)
					Else
						MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。",  , DEFINI.AppName)
					End If
					Exit Sub
				End If
			End If
			' The lower bound must be strictly below the upper bound. For example, -0.5 and 0.5
			' pass, while 0.5 and 0.5 are refused as equal.
			If RefY >= RefX Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("Invalid ray coordinate.",  , DEFINI.AppName)
				Else
					MsgBox("下限座標値が上限座標値以上に指定されました",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		s = 0
		hc02 = 0
		
		' SYSLEN allows start surface 0, but the SYSPAY/SYSPCY/SYSPAU/SYSPCU group below requires
		' at least 1. Both groups are capped at Msurf.
		If vtype = "SYSLEN " Then 
			s = jsQ
			If s < 0 Or DEFINI.Msurf < s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Surface Number " & CStr(s) & " is invalid."
				Else
					c = "範囲外の面番号" & CStr(s) & "が指定されました"
				End If
				MsgBox(c,  , DEFINI.AppName)
				Exit Sub
			End If
		ElseIf vtype = "SYSPAY " Or vtype = "SYSPCY " Or vtype = "SYSPAU " Or vtype = "SYSPCU " Then 
			s = jsQ
			If s < 1 Or DEFINI.Msurf < s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Surface Number " & CStr(s) & " is invalid."
				Else
					c = "範囲外の面番号" & CStr(s) & "が指定されました"
				End If
				MsgBox(c,  , DEFINI.AppName)
				Exit Sub
			End If
		ElseIf vtype = "SPDRAD " Or vtype = "YFANDY " Or vtype = "XFANDX " Or vtype = "YFANDYA" Or vtype = "XFANDXA" Then 
			s = jsQ
			If s < 0 Or DEFINI.Nwave < s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Wave Nbr " & CStr(s) & " is invalid."
					MsgBox(c,  , DEFINI.AppName)
				Else
					MsgBox("波長指定が不適切です",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		ElseIf vtype = "YFANMAX" Or vtype = "XFANMAX" Then 
			s = jsQ
			If s < 0 Or DEFINI.Nwave < s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Wave Nbr " & CStr(s) & " is invalid."
					MsgBox(c,  , DEFINI.AppName)
				Else
					MsgBox("波長指定が不適切です",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		' The SYSLEN end surface runs from 1 to Msurf, one narrower at the bottom than the start
		' surface.
		If vtype = "SYSLEN " Then 
			hc02 = jeQ
			If hc02 < 1 Or DEFINI.Msurf < hc02 Then
				If ComAnalysis.Language = "ENG" Then
					c = "Surface Number " & CStr(hc02) & " is invalid."
				Else
					c = "範囲外の面番号" & CStr(hc02) & "が指定されました"
				End If
				MsgBox(c,  , DEFINI.AppName)
				Exit Sub
			End If
		ElseIf vtype = "SPDRAD " Then 
			' A zero grid division defaults to 16 before the 4 to 32 range test, so an empty entry
			' is accepted. Any other value outside that range, such as 2 or 40, is refused.
			hc02 = jeQ
			If hc02 = 0 Then
				hc02 = 16
			End If
			If hc02 < 4 Or 32 < hc02 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("Aperture Grid Division must be >=4 and <=32.",  , DEFINI.AppName)
				Else
					MsgBox("開口分割数の下限値は４、上限値は32です。",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		ElseIf vtype = "YFANDY " Or vtype = "XFANDX " Or vtype = "YFANDYA" Or vtype = "XFANDXA" Or vtype = "YFANMAX" Or vtype = "XFANMAX" Then 
			' A zero ray count defaults to 11, then must lie in 3 to 21. For example, 0 becomes 11
			' and passes, while 25 is refused.
			hc02 = jeQ
			If hc02 = 0 Then
				hc02 = 11
			End If
			If hc02 < 3 Or 21 < hc02 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("Number of rays must be >=3 and <=21.",  , DEFINI.AppName)
				Else
					MsgBox("光線本数の下限値は３、上限値は21です。",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		' Types ending in 2 need at least two defined wavelengths.
		If vtype = "SYSAC2 " Or vtype = "RAYLC2 " Then 
			If DEFINI.Nwave < 2 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("Number of wavelengths must be >=2 for this element.",  , DEFINI.AppName)
				Else
					MsgBox("この要素を指定するためには２以上の波長数が必要です",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		' Types ending in 3 need at least three defined wavelengths.
		If vtype = "SYSAC3 " Or vtype = "RAYLC3 " Then 
			If DEFINI.Nwave < 3 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("Number of wavelengths must be >=3 for this element.",  , DEFINI.AppName)
				Else
					MsgBox("この要素を指定するためには３以上の波長数が必要です",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		' The start surface may equal the end surface. For example, 3 to 3 passes, but 5 to 3 is
		' refused.
		If vtype = "SYSLEN " Then 
			If s > hc02 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("First surf number i must be <= Last surf number j.",  , DEFINI.AppName)
				Else
					MsgBox("開始面番号i < 終了面番号j が必要です。",  , DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		If vtype = "RAYLEN " Then 
			If ComAnalysis.RayAiming = 1 Then
				v3 = System.Math.Sqrt(System.Math.Pow(RefY, 2) + System.Math.Pow(RefX, 2))
				If v3 > 1 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .",  , DEFINI.AppName)
					Else
						MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。",  , DEFINI.AppName)
					End If
					Exit Sub
				End If
			End If
			' RAYLEN takes its surface from the jsOpeBox text via Val, not from jsQ. The surface
			' must be from 0 up to but not including Msurf, and is copied into hc02 so both stored
			' numbers agree.
			s = CShort(Val(jsOpeBox.Text))
			If s < 0 Or DEFINI.Msurf <= s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Invalid surface number " & CStr(s)
				Else
					c = "範囲外の面番号" & CStr(s) & "が指定されました"
				End If
				MsgBox(c,  , DEFINI.AppName)
				Exit Sub
				
			Else
				hc02 = s
			End If
		End If
		
		If vtype = "RAYCOY " Or vtype = "RAYCOX " Or vtype = "RAYTANY" Or vtype = "RAYTANX" Or vtype = "RAYIANG" Or vtype = "RAYRANG" Or vtype = "RAY_DY " Or vtype = "RAY_DX " Or vtype = "RAY_DR " Or vtype = "RAYCODY" Then 
			If ComAnalysis.RayAiming = 1 Then
				v3 = System.Math.Sqrt(System.Math.Pow(RefY, 2) + System.Math.Pow(RefX, 2))
				If v3 > 1 Then
					If ComAnalysis.Language = "ENG" Then
						MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .",  , DEFINI.AppName)
					Else
						MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。",  , DEFINI.AppName)
					End If
					Exit Sub
				End If
			End If
			' For these ray types a zero surface means the last surface, Msurf. The range test
			' therefore rejects only negatives and values above Msurf, and hc02 mirrors s.
			s = jsQ
			If s = 0 Then
				s = DEFINI.Msurf
			End If
			If s < 0 Or DEFINI.Msurf < s Then
				If ComAnalysis.Language = "ENG" Then
					c = "Invalid Surface Number." & CStr(s)
				Else
					c = "範囲外の面番号" & CStr(s) & "が指定されました"
				End If
				MsgBox(c,  , DEFINI.AppName)
				Exit Sub
			End If
			hc02 = s
		End If
		
		vTgtMode = vTgtModeQ
		' The duplicate scan compares the new operand only with stored entries that have the same
		' target mode, so an identical operand with a different mode is always accepted. Stored
		' entries occupy indices 1 through Noperand.
		If OptimizeCom.Noperand >= 1 Then
			
			For i = 1 To OptimizeCom.Noperand
				If vTgtMode = OptimizeCom.OpeTgtMode(i) Then
					' System-wide types such as SYSEFL, SYSPOW, SYSMAG, SYSNAI, SYSAC2, SYSAC3 and
					' ROBUST are unique per target mode regardless of any other field.
					If vtype = "SYSEFL " And vtype = OptimizeCom.OpeType(i) Then
						If ComAnalysis.Language = "ENG" Then
							c = "SYSEFL with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSEFLは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSPOW " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSPOW with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSPOWは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSMAG " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSMAG with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSMAGは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSNAI " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSNAI with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSNAIは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSLEN " And vtype = OptimizeCom.OpeType(i) And s = OptimizeCom.jsOpe(i) And hc02 = OptimizeCom.jeOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSLEN with the same target mode and the same surface numbers already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ面番号の要素SYSLENは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSAC2 " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSAC2 with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSAC2は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSAC3 " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSAC3 with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素SYSAC3は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSPAY " And vtype = OptimizeCom.OpeType(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSPAY with the same target mode and the same surface number already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ面番号の要素SYSPAYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSPCY " And vtype = OptimizeCom.OpeType(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSPCY with the same target mode and the same surface number already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ面番号の要素SYSPCYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSPAU " And vtype = OptimizeCom.OpeType(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSPAU with the same target mode and the same surface number already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ面番号の要素SYSPAUは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SYSPCU " And vtype = OptimizeCom.OpeType(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SYSPCU with the same target mode and the same surface number already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ面番号の要素SYSPCUは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_DIS%" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_DIS% with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_DIS%は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_LC2 " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_LC2 with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_LC2は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_LC3 " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_LC3 with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_LC3は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYLEN " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYLEN with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYLENは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYCOY " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYCOY with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYCOYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYCOX " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYCOX with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYCOXは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYTANY" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYTANY with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYTANYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYTANX" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYTANX with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYTANXは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "SPDRAD " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "SPDRAD with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素SPDRADは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_ASM " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_ASM with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_ASMは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_ASS " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_ASS with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_ASSは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_ASD " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_ASD with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_ASDは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "CH_ASZ " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "CH_ASZ with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素CH_ASZは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYIANG" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYIANG with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素RAYIANGは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYRANG" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYRANG with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素RAYRANGは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAY_DY " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAY_DY with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素RAY_DY は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAY_DX " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAY_DX with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素RAY_DX は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAY_DR " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAY_DR with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素RAY_DR は既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "RAYCODY" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) And RefY = OptimizeCom.OpeRefY(i) And RefX = OptimizeCom.OpeRefX(i) And s = OptimizeCom.jsOpe(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "RAYCODY with the same target mode and the same ray already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ光線の要素RAYCODYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "YFANDY " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "YFANDY with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素YFANDYは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "XFANDX " And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "XFANDX with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素XFANDXは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "YFANDYA" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "YFANDYA with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素YFANDYAは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "XFANDXA" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "XFANDXA with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素XFANDXAは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "YFANMAX" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "YFANMAX with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素YFANMAXは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "XFANMAX" And vtype = OptimizeCom.OpeType(i) And Fob = OptimizeCom.OpeObj(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "XFANMAX with the same target mode and the same object point already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモード、同じ物点の要素XFANMAXは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					ElseIf vtype = "ROBUST " And vtype = OptimizeCom.OpeType(i) Then 
						If ComAnalysis.Language = "ENG" Then
							c = "ROBUST with the same target mode already exists. "
							c = c & vbCrLf & "Not added. "
						Else
							c = "同じモードの要素ROBUSTは既に有ります。 "
							c = c & vbCrLf & "追加できません。 "
						End If
						MsgBox(c,  , DEFINI.AppName)
						Exit Sub
					End If
				End If
			Next 
		End If
		
		vtarget = vtargetQ
		vweight = vweightQ
		
		' Adding ROBUST resets the robust settings to their defaults: object fraction 1, vertical
		' limits -1 to 1 and horizontal limit 1. It then scans the vignetting sets, and the last
		' set whose object value is exactly 1 supplies the limits. With Nvigset 0 the defaults
		' stay. All this happens before OperandFunc runs below.
		If vtype = "ROBUST " Then 
			ComAnalysis.IRobust = 1
			
			ComAnalysis.RobustFobY = 1#
			ComAnalysis.F0VigYU = 1#
			ComAnalysis.F1VigYL = -1
			ComAnalysis.F1VigYU = 1#
			ComAnalysis.F1VigXU = 1#
			For h = 1 To ComAnalysis.Nvigset
				If ComAnalysis.VigObjV(h) = 1# Then
					ComAnalysis.F1VigYL = ComAnalysis.VigYLV(h)
					ComAnalysis.F1VigYU = ComAnalysis.VigYUV(h)
					ComAnalysis.F1VigXU = ComAnalysis.VigXUV(h)
				End If
			Next 
		End If
		
		' Noperand grows only here, after every check has passed, so any refusal above leaves the
		' arrays and count untouched.
		OptimizeCom.Noperand = OptimizeCom.Noperand + 1
		
		' All thirteen parallel arrays are resized to the same upper bound, keeping index i
		' aligned across them. jOpe and OpeWeightedValue are resized here but not assigned.
		ReDim Preserve OptimizeCom.OpeType(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.jsOpe(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.jeOpe(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.jOpe(OptimizeCom.Noperand)
		
		ReDim Preserve OptimizeCom.OpeTgtMode(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeTarget(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeWeight(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeObj(OptimizeCom.Noperand)
		
		ReDim Preserve OptimizeCom.OpeRefY(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeRefX(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeElmt(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeValue(OptimizeCom.Noperand)
		ReDim Preserve OptimizeCom.OpeWeightedValue(OptimizeCom.Noperand)
		
		OptimizeCom.OpeType(OptimizeCom.Noperand) = vtype
		OptimizeCom.OpeObj(OptimizeCom.Noperand) = Fob
		OptimizeCom.OpeRefY(OptimizeCom.Noperand) = RefY
		OptimizeCom.OpeRefX(OptimizeCom.Noperand) = RefX
		
		OptimizeCom.jsOpe(OptimizeCom.Noperand) = s
		
		OptimizeCom.jeOpe(OptimizeCom.Noperand) = hc02
		OptimizeCom.OpeTarget(OptimizeCom.Noperand) = vtarget
		OptimizeCom.OpeTgtMode(OptimizeCom.Noperand) = vTgtMode
		OptimizeCom.OpeWeight(OptimizeCom.Noperand) = vweight
		
		' The new entry must be fully filled in before this call, which receives only its index.
		OperandFunc(OptimizeCom.Noperand, vElement)
		OptimizeCom.OpeElmt(OptimizeCom.Noperand) = vElement
		
		' IRobust is set to 1 again after OperandFunc, so for ROBUST it is 1 on return whatever
		' the call left in it.
		If vtype = "ROBUST " Then ComAnalysis.IRobust = 1
		
		' Element values of 1e15 or more are recorded as exactly 1e15. This test comes first, so
		' it applies even in DSP, HIB or LOB mode.
		If vElement >= 0.1000000000E+16 Then
			OptimizeCom.OpeValue(OptimizeCom.Noperand) = 0.1000000000E+16
		ElseIf OptimizeCom.OpeTgtMode(OptimizeCom.Noperand) = "HIB" And OptimizeCom.OpeElmt(OptimizeCom.Noperand) <= OptimizeCom.OpeTarget(OptimizeCom.Noperand) Then 
			OptimizeCom.OpeValue(OptimizeCom.Noperand) = 0
		ElseIf OptimizeCom.OpeTgtMode(OptimizeCom.Noperand) = "LOB" And OptimizeCom.OpeTarget(OptimizeCom.Noperand) <= OptimizeCom.OpeElmt(OptimizeCom.Noperand) Then 
			OptimizeCom.OpeValue(OptimizeCom.Noperand) = 0
		ElseIf OptimizeCom.OpeTgtMode(OptimizeCom.Noperand) = "DSP" Then 
			OptimizeCom.OpeValue(OptimizeCom.Noperand) = 0
		Else
			' Otherwise the contribution is the squared deviation times the weight. For example,
			' element 12, target 10 and weight 2 give (12 - 10)^2 * 2 = 8, and the sign of the
			' deviation does not matter.
			OptimizeCom.OpeValue(OptimizeCom.Noperand) = (vElement - vtarget) ^ 2 * vweight
		End If
		
	End Sub
End Class
