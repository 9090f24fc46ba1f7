Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Operands
	Inherits System.Windows.Forms.Form
#Region "Private Methods"
	''' <summary>
	''' Lays out the fields of the newly chosen type at once, filled from the element named in
	''' OpeNbrBox, or from the empty record 0 when that number names no element.
	''' </summary>
	Private Sub OpeTypComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpeTypComboBox.SelectedIndexChanged
		' Val reads only the leading number in the text and ignores the rest. For example, "3abc"
		' gives 3, " 3 " gives 3, and an empty box gives 0. The Double result is then converted to
		' Short with round-half-to-even, so "2.5" becomes 2 and "3.5" becomes 4. Text beyond the
		' Short range, such as "40000", throws OverflowException on this line, before the range
		' check runs.
		Dim iNbr As Short = Val(OpeNbrBox.Text)
		' Any number outside 1 to Noperand falls back to record 0. With Noperand = 4, "4" keeps 4,
		' while "5", "-1" and "0" all give 0. Or evaluates both tests here, which does no harm
		' because neither test has side effects.
		If iNbr < 1 Or iNbr > Noperand Then iNbr = 0
		' Only the checked index is passed on. The layout itself is read from the combo text
		' inside the called method. SelectedIndexChanged also fires when SelectedIndex is set in
		' code, so any such assignment rebuilds the fields in the same way, using whatever number
		' OpeNbrBox holds at that moment.
		EditDispOnOpeTypCombo(iNbr)
	End Sub
	''' <summary>
	''' Lays out the operand fields for the type currently shown in OpeTypComboBox and fills the
	''' visible boxes from stored operand record iNbr. The layout follows the combo text, not the
	''' stored OpeType, so the two can differ. iNbr must be a valid index into the OptimizeCom
	''' operand arrays.
	''' </summary>
	Private Sub EditDispOnOpeTypCombo(ByVal iNbr As Short)
		' Holds the seven-character key that the Select matches. An empty combo text gives an
		' empty key, which no case matches, so only the js reset below takes effect.
		Dim ToolType As String
		Dim ComCode As Short = 0
		' Every value written to a box comes from this stored record. Each call therefore
		' overwrites whatever the user typed into a visible box. A box that gets hidden keeps its
		' old text, because hiding does not clear it.
		Dim ii As Short = iNbr
		' ii is the same index as iNbr. Every value is copied into a local before any control
		' changes. The method only reads OptimizeCom and never writes to it, so redisplaying a
		' record leaves the stored operand untouched, whatever the boxes show.
		Dim ComOpeType As String = OptimizeCom.OpeType(ii)
		' The object value and the two reference values are Doubles. Every case that shows one
		' formats it with the same zero test, the thresholds 100000 and 0.00001, and 16-character
		' right alignment.
		Dim ComOpeObj As Double = OptimizeCom.OpeObj(ii)
		' RefY always goes to OpeRefYBox and RefX to OpeRefXBox, whether the captions above them
		' read Y and X or name the lower and upper fan limits.
		Dim ComOpeRefY As Double = OptimizeCom.OpeRefY(ii)
		Dim ComOpeRefX As Double = OptimizeCom.OpeRefX(ii)
		' Js and Je are Short, so their text is never longer than six characters. The widest
		' value, -32768, fills the "@@@@@@" field exactly, and every other value gets at least one
		' leading space.
		Dim Js As Short = OptimizeCom.jsOpe(ii)
		Dim Je As Short = OptimizeCom.jeOpe(ii)
		Dim ComOpeTarget As Double = OptimizeCom.OpeTarget(ii)
		Dim ComOpeTgtMode As String = OptimizeCom.OpeTgtMode(ii)
		Dim ComOpeWeight As Double = OptimizeCom.OpeWeight(ii)
		Dim ComOpeElmt As Double = OptimizeCom.OpeElmt(ii)
		' The js label, hint and visibility are reset before the Select because several cases
		' relabel or show them. A case that shows jsLabel without setting its text, such as
		' SYSLEN, gets this "First Srf i" default. Any Language value other than "ENG" gives the
		' Japanese text.
		If ComAnalysis.Language = "ENG" Then
			jsLabel.Text = "First Srf i"
		Else
			jsLabel.Text = "開始面番号i"
		End If
		' The js group starts hidden. An operand type with no matching case therefore ends with
		' the js controls hidden.
		jsLabel.Visible = False
		jsOpeBox.Visible = False
		' The default hint is the wavelength "0 means ALL" text. The RAY angle and coordinate
		' cases overwrite it with the image-surface hint.
		If ComAnalysis.Language = "ENG" Then
			jsCommentLabel.Text = " 0 means 'ALL'"
		Else
			jsCommentLabel.Text = " 0値なら全波長"
		End If
		' Only the SPDRAD case, the six fan cases and the RAYCO, RAYTAN, RAYIANG and RAYRANG cases
		' set this hint visible again. Every other case, including those that show jsOpeBox,
		' leaves it hidden.
		jsCommentLabel.Visible = False
		' Only the first seven characters of the combo text pick the case. Six-letter codes
		' therefore carry a trailing space in their Case labels, and CH_DIS% uses all seven. If
		' the combo text is shorter than seven characters, Mid returns all of it.
		ToolType = Mid(OpeTypComboBox.Text, 1, 7)
		' There is no Case Else. For an unmatched type, every control outside the js group keeps
		' the visibility and text left by the previous selection.
		Select Case ToolType
			' System-level operand with no object value, reference point or number field, so every
			' optional input is hidden.
			Case "SYSEFL "
				' Hiding does not clear text. The object and reference boxes therefore keep
				' whatever an earlier layout wrote into them, unseen, for as long as this type
				' stays selected.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				' These three lines repeat the reset made before the Select, so removing them here
				' would not change what the user sees.
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				' The je group has no reset before the Select, so every case must set its
				' visibility itself. A case that skipped these lines would show the je controls
				' exactly as the previous type left them.
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSEFL: all optional inputs hidden.
			Case "SYSPOW "
				' As in SYSEFL, no field of the record is written to any box. The stored Js, Je
				' and object values are neither shown nor checked for this type.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSEFL: all optional inputs hidden.
			Case "SYSMAG "
				' The key comes from the first seven characters only. A list item such as "SYSMAG
				' extra" still gives "SYSMAG " and lands in this case.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSEFL: all optional inputs hidden.
			Case "SYSNAI "
				' A combo text of exactly "SYSNAI", with nothing after it, gives the six-character
				' key "SYSNAI". That key does not equal this label, so the match relies on the
				' item text carrying at least the trailing space.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Surface range operand: js is the first surface and je the last. jsLabel keeps the
			' "First Srf i" default set before the Select.
			Case "SYSLEN "
				' Of all the cases, only this one shows js and je as a pair of surface numbers,
				' rather than as a wavelength and a count.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				' Js is written as a whole number and then right-aligned in six characters. For
				' example, 3 becomes "     3" and 12 becomes "    12".
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' jeLabel text is set here because SPDRAD and the fan cases relabel it, and
					' nothing resets it before the Select.
					jeLabel.Text = "Last Srf  j"
				Else
					jeLabel.Text = "終了面番号j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				' Je goes through the same two-step format as Js. For example, 0 becomes "     0"
				' and -5 becomes "    -5", each six characters wide.
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				' SYSLEN shows no hint for either surface number.
				jeCommentLabel.Visible = False
			' Same layout as SYSEFL: all optional inputs hidden.
			Case "SYSAC2 "
				' No stored value reaches the form for this type. The only text written in this
				' call comes from the language defaults for jsLabel and jsCommentLabel set before
				' the Select.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSEFL: all optional inputs hidden.
			Case "SYSAC3 "
				' If this block is changed to show a field, that field's text must also be written
				' here. Otherwise the box would reappear holding the value of whichever type was
				' shown before.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Single-surface operand: only js is shown, relabelled as a surface number.
			' jsCommentLabel stays hidden from the reset before the Select.
			Case "SYSPAY "
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				' jsLabel must be set here because the reset wrote "First Srf i". Without these
				' lines, this single-surface type would be captioned as the start of a surface
				' range.
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				' jsCommentLabel is not touched in this case, so it stays hidden and still holds
				' the wavelength text written by the reset.
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				' Only Js is shown. The stored Je is read but written to no box for this type.
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSPAY: one surface number in js, je hidden.
			Case "SYSPCY "
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				' This case matches SYSPAY line for line. A change to any one of the four
				' single-surface cases (SYSPAY, SYSPCY, SYSPAU and SYSPCU) must be repeated in the
				' other three.
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				' A stored Js of 0 shows as "     0" with five leading spaces, and no hint
				' explains what 0 means for this type.
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSPAY: one surface number in js, je hidden.
			Case "SYSPAU "
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				' Both English captions are eleven characters long, so the trailing "i" of "  Srf
				' Nbr i" sits in the same column as in "First Srf i".
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as SYSPAY: one surface number in js, je hidden.
			Case "SYSPCU "
				' Same layout as SYSPAY: the object and reference inputs are hidden, and js
				' carries one surface number.
				ObjLabel.Visible = False
				OpeObjBox.Visible = False
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				' js is shown here even when it was hidden by the reset, because visibility is set
				' on every call rather than toggled.
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Operand with an object value only; the reference, js and je inputs are hidden.
			Case "CH_DIS%"
				' CH_DIS% is the only key whose seventh character is not a space or a letter. Its
				' label needs all seven characters, because a six-character prefix would never
				' equal it.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				' Zero is tested first because otherwise it would fall into the below-0.00001
				' branch and show as "0.000000E+00".
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					' Between the thresholds, six decimals are kept and later digits are rounded
					' away on screen. For example, 3.14159265 shows as "3.141593".
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				' The text is right-aligned in a 16-character field. For example, "12.500000"
				' (nine characters) gets seven leading spaces.
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' This type has no reference point, so the Y and X captions and boxes are hidden,
				' with their text left as the previous layout set it.
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as CH_DIS%: object value only.
			Case "CH_LC2 "
				' Same object-only layout as CH_DIS%, with the record's object value written into
				' the box on every call.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				' The formatted value is never longer than 14 characters, so every result gets at
				' least two leading spaces. For example, fixed "-99999.999999" is 13 characters
				' and exponent "-1.234568E+300" is 14.
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as CH_DIS%: object value only.
			Case "CH_LC3 "
				' Same object-only layout as CH_DIS%.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				' A stored 0 takes this first branch, so the box reads "0.000000", padded to 16
				' characters with eight leading spaces.
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Object value, reference Y/X and one surface number in js. Unlike the RAYCO and
			' RAYTAN cases, no js hint is shown.
			Case "RAYLEN "
				' This is the first RAY case. It shows the object value, a reference point and one
				' surface number, but hides je.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' RefLabel's text is never set in this method. The same caption therefore appears
				' above the point coordinates here and above the fan limits in the fan cases.
				RefLabel.Visible = True
				' LabelY and LabelX are set back to " Y" and " X" here because the fan cases
				' rename them to lower and upper limits.
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				' RefY and RefX use the same zero, exponent and 16-character right-alignment rules
				' as the object value.
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				' Example: RefX = -0.000003 is below 0.00001 in magnitude, so it becomes
				' "-3.000000E-06". That is 13 characters, so the padding below adds three leading
				' spaces.
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				' jsLabel is relabelled from the "First Srf i" default to a single surface number.
				If ComAnalysis.Language = "ENG" Then
					' The surface-number caption replaces "First Srf i", because RAYLEN takes one
					' surface, not the start of a range.
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				' The je group is hidden, so the stored Je plays no part in this type's display.
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' js is a wavelength number, where 0 selects all wavelengths, and je is the number of
			' aperture divisions. Both hints are shown.
			Case "SPDRAD "
				' SPDRAD shows the object value plus a wavelength number and a division count, and
				' no reference point.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' The reference captions and boxes are hidden, but their text, possibly fan-limit
				' captions from an earlier fan layout, stays in place.
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				If ComAnalysis.Language = "ENG" Then
					' js is relabelled as a wavelength number, so the same Js field that holds a
					' surface number for other types is read here as a wavelength index.
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' Writing the wavelength hint again makes this case independent of the reset
					' text. Editing the default before the Select alone would not change what
					' SPDRAD shows.
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					' jeLabel must be set here, since no reset exists for it and a SYSLEN or fan
					' layout may have left another caption.
					jeLabel.Text = "Ap Divide j"
				Else
					jeLabel.Text = "開口分割数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				' The box shows the stored Je as it is. A stored 0 appears as "     0", even
				' though the hint says 0 stands for 16.
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' The range 4 to 32 and the default of 16 appear only as hint text. This
					' method neither checks nor applies them.
					jeCommentLabel.Text = " 4≦j≦32, 0 mean 16"
				Else
					jeCommentLabel.Text = " 4≦j≦32, 0値なら16"
				End If
				jeCommentLabel.Visible = True
			' Ray operand with object value, reference Y/X and a surface number i, where 0 stands
			' for the image surface. The hint replaces the wavelength default.
			Case "RAYCOY "
				' RAYCOY shows the object value, the reference Y and X, and one surface number
				' with the image-surface hint.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' RefLabel, LabelY and LabelX are all made visible together, so the captions and
				' both boxes always appear as a set.
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' The image-surface hint overwrites the wavelength default for this call only.
					' The next call's reset writes the wavelength text back before any case runs.
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				' je is hidden, so a je hint left visible by a previous SPDRAD or fan layout
				' disappears.
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYCODY"
				' "RAYCODY" fills all seven characters, so this label has no trailing space,
				' unlike "RAYCOY ".
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYCOX "
				' Same as RAYCOY: object value, reference point, surface number i and the
				' image-surface hint.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				' The " Y" and " X" captions are rewritten on every call, so they are correct here
				' even right after a fan layout.
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYTANY"
				' Same layout as RAYCOY. The seven-character key "RAYTANY" is matched without any
				' padding space.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				' Js is formatted exactly as in the surface cases, so 0 shows as "     0", and the
				' hint below explains it as the image surface.
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYTANX"
				' Same layout as RAYCOY, with all seven key characters used.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYIANG"
				' Same layout as RAYCOY. The object value, both reference values and Js all come
				' from record iNbr.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' Only the RAY cases write this image-surface text, and each one also sets the
					' hint visible right after.
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAYCOY, including the image-surface hint.
			Case "RAYRANG"
				' Same layout as RAYCOY, the last of the cases that show a surface number with the
				' image-surface hint.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "  Srf Nbr i"
				Else
					jsLabel.Text = "    面番号i"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means Image Surf"
				Else
					jsCommentLabel.Text = " 0なら像面"
				End If
				jsCommentLabel.Visible = True
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Object value and reference Y/X only; no surface or wavelength number is shown.
			Case "RAY_DY "
				' RAY_DY shows the object value and reference point only. js and je are hidden,
				' and neither Js nor Je is written.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' RefLabel, LabelY and LabelX are shown and recaptioned as Y and X, as in the
				' other point cases.
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				' jsCommentLabel is not touched in this case, so it stays hidden from the reset
				' before the Select. jeCommentLabel is hidden twice.
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jeCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAY_DY: object value and reference Y/X only.
			Case "RAY_DX "
				' Same layout as RAY_DY: object value and reference point, with the js and je
				' groups hidden.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				' jsCommentLabel stays hidden from the reset before the Select.
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jeCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as RAY_DY: object value and reference Y/X only.
			Case "RAY_DR "
				' Same layout as RAY_DY. The stored Js and Je are read but not shown for this
				' type.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				LabelY.Text = " Y"
				LabelY.Visible = True
				LabelX.Text = " X"
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				' jsCommentLabel stays hidden from the reset before the Select.
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jeCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Fan operand. The two reference boxes hold the fan limits rather than a point:
			' OpeRefYBox (OpeRefY) holds the lower limit YL and OpeRefXBox (OpeRefX) holds the
			' upper limit YU. js is the wavelength number and je the ray count.
			Case "YFANDY "
				' YFANDY shows every input group: object value, two limit boxes, a wavelength
				' number and a ray count, each with its caption and, for js and je, a hint.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' RefLabel keeps the same caption it has in the RAY cases, while the two limit
				' captions below replace " Y" and " X".
				RefLabel.Visible = True
				' LabelY and LabelX are renamed to the limit captions. Any later RAY case must set
				' them back to " Y" and " X".
				If ComAnalysis.Language = "ENG" Then
					LabelY.Text = "YFAN min (YL)"
					LabelX.Text = "YFAN max (YU)"
				Else
					LabelY.Text = "子午光線下限 YL"
					LabelX.Text = "子午光線上限 YU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				' Example: a stored RefY of -1 and RefX of 1 show as "-1.000000" under YL and
				' "1.000000" under YU. Nothing here checks that the lower limit is below the
				' upper.
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				' Js is shown as a wavelength number, and the hint set next says 0 selects all
				' wavelengths.
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					' jeLabel becomes a ray count here, replacing whatever caption SYSLEN or
					' SPDRAD may have left.
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				' The stored Je is shown unchanged. A value outside 3 to 21, or 0, appears as
				' stored, despite the hint.
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					' The range 3 to 21 and the default of 11 appear only as hint text. This
					' method neither checks nor applies them.
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Same layout as YFANDY: OpeRefY is the lower limit YL, OpeRefX the upper limit YU, js
			' the wavelength and je the ray count.
			Case "YFANDYA"
				' "YFANDYA" uses all seven characters. A combo text starting "YFANDY " with a
				' space reaches the previous case instead.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				' Same set of inputs and captions as YFANDY, so edits to one fan case usually need
				' repeating in all six.
				RefLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					LabelY.Text = "YFAN min (YL)"
					LabelX.Text = "YFAN max (YU)"
				Else
					LabelY.Text = "子午光線下限 YL"
					LabelX.Text = "子午光線上限 YU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Sagittal fan operand. Despite the box names, OpeRefYBox (OpeRefY) holds the lower
			' limit XL and OpeRefXBox (OpeRefX) holds the upper limit XU. js and je mean the same
			' as in YFANDY.
			Case "XFANDX "
				' XFANDX has the same input set as YFANDY. Only the limit captions change to the
				' sagittal X limits.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					' These captions go onto LabelY and LabelX, so the XL lower limit appears
					' beside the box named for Y.
					LabelY.Text = "XFAN min (XL)"
					LabelX.Text = "XFAN max (XU)"
				Else
					LabelY.Text = "球欠光線下限 XL"
					LabelX.Text = "球欠光線上限 XU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Same layout as XFANDX: OpeRefY is the lower limit XL and OpeRefX the upper limit XU.
			Case "XFANDXA"
				' Same layout as XFANDX, selected by the full seven-character key "XFANDXA".
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					LabelY.Text = "XFAN min (XL)"
					LabelX.Text = "XFAN max (XU)"
				Else
					LabelY.Text = "球欠光線下限 XL"
					LabelX.Text = "球欠光線上限 XU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Same layout as YFANDY: OpeRefY is the lower limit YL and OpeRefX the upper limit YU.
			Case "YFANMAX"
				' Same layout as YFANDY, with YL and YU captions, the wavelength number and the
				' ray count.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					LabelY.Text = "YFAN min (YL)"
					LabelX.Text = "YFAN max (YU)"
				Else
					LabelY.Text = "子午光線下限 YL"
					LabelX.Text = "子午光線上限 YU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				' Js shows in the six-character field. For example, a stored 2 appears as "     2"
				' under the wavelength caption.
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Same layout as XFANDX: OpeRefY is the lower limit XL and OpeRefX the upper limit XU.
			Case "XFANMAX"
				' Same layout as XFANDX, with XL and XU captions over the Y- and X-named boxes.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					LabelY.Text = "XFAN min (XL)"
					LabelX.Text = "XFAN max (XU)"
				Else
					LabelY.Text = "球欠光線下限 XL"
					LabelX.Text = "球欠光線上限 XU"
				End If
				LabelY.Visible = True
				LabelX.Visible = True
				OpeRefYBox.Visible = True
				OpeRefXBox.Visible = True
				If ComOpeRefY = 0 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefY) >= 100000 Or System.Math.Abs(ComOpeRefY) < 0.00001 Then
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(ComOpeRefY, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				If ComOpeRefX = 0 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				ElseIf System.Math.Abs(ComOpeRefX) >= 100000 Or System.Math.Abs(ComOpeRefX) < 0.00001 Then
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(ComOpeRefX, "0.000000")
				End If
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsLabel.Text = "Wvl Nbr(WV)"
				Else
					jsLabel.Text = "波長番号WV"
				End If
				jsLabel.Visible = True
				jsOpeBox.Visible = True
				jsOpeBox.Text = VB6.Format(VB6.Format(Js, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jsCommentLabel.Text = " 0 means 'ALL'"
				Else
					jsCommentLabel.Text = " 0値なら全波長"
				End If
				jsCommentLabel.Visible = True
				If ComAnalysis.Language = "ENG" Then
					jeLabel.Text = "NbrOfRays j"
				Else
					jeLabel.Text = "光線本数j"
				End If
				jeLabel.Visible = True
				jeOpeBox.Visible = True
				' The ray count is shown as stored, with the same 3-to-21 hint as the other fan
				' cases.
				jeOpeBox.Text = VB6.Format(VB6.Format(Je, "0"), "@@@@@@")
				If ComAnalysis.Language = "ENG" Then
					jeCommentLabel.Text = " 3≦j≦21, 0 means 11"
				Else
					jeCommentLabel.Text = " 3≦j≦21, 0値なら11"
				End If
				jeCommentLabel.Visible = True
			' Same layout as CH_DIS%: object value only.
			Case "CH_ASM "
				' CH_ASM returns to the object-only layout, hiding the reference, js and je groups
				' that a preceding fan layout left visible.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as CH_DIS%: object value only.
			Case "CH_ASS "
				' Same object-only layout as CH_DIS%.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as CH_DIS%: object value only.
			Case "CH_ASD "
				' Same object-only layout as CH_DIS%. The stored object value is formatted with
				' the same zero test and thresholds.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				jeCommentLabel.Visible = False
			' Same layout as CH_DIS%: object value only.
			Case "CH_ASZ "
				' Last case. Same object-only layout as CH_DIS%, hiding every group except the
				' object value.
				ObjLabel.Visible = True
				OpeObjBox.Visible = True
				If ComOpeObj = 0 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				ElseIf System.Math.Abs(ComOpeObj) >= 100000 Or System.Math.Abs(ComOpeObj) < 0.00001 Then
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(ComOpeObj, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				RefLabel.Visible = False
				LabelY.Visible = False
				LabelX.Visible = False
				OpeRefYBox.Visible = False
				OpeRefXBox.Visible = False
				jsLabel.Visible = False
				jsOpeBox.Visible = False
				jsCommentLabel.Visible = False
				jeLabel.Visible = False
				jeOpeBox.Visible = False
				' After this line the method ends. The only state it leaves behind is control text
				' and visibility, and the stored record is unchanged.
				jeCommentLabel.Visible = False
		End Select
	End Sub
#End Region
End Class
