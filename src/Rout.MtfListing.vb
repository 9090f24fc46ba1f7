' Produces the MTF result listing for the Rout form, both as plain text for the clipboard and as
' text drawn on DrawP. GmtfClip builds the report in Moji from the shared DEFINI and ComAnalysis
' values. The report holds the header, field and image height, focus shift, a wavelength and
' weight table, one T/S row per frequency step and a cut-off frequency line. Called with
' WindowOutFlag 0, it copies that text to the clipboard and then calls GmtfOut. GmtfOut sizes and
' clears the drawing surface, then calls GmtfClip again with flag 1 to rebuild the text without a
' clipboard copy or another GmtfOut call. Both methods overwrite ComAnalysis.iwStart and iwEnd as
' a side effect.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Rout
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#End Region 
	
	''' <summary>
	''' Moji is replaced rather than appended to, so the caller gets only the report. A
	''' WindowOutFlag other than 0 just returns the text; 0 also copies it, shows a confirmation and
	''' draws it through GmtfOut. Runtime errors are shown in a message box, and Moji is left as far
	''' as it got.
	''' </summary>
	Private Sub GmtfClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
		
		Dim Dxy, EfrRatio As Double
		Dim JyoOpD, Word, Word2 As String
		Dim i, j, k, iwSt, iwEd As Short
		Dim DefocusPos, Mtf1, Mtf2, Mtfs As Double
		Dim fs, fx, fy As Double
		Dim used_MTFG1, used_MTFG2 As Double
		Dim MtfNA, MtfCutFrec1, MtfCutFrec2 As Double
		Dim FocusPos As String
		Dim FangOut As Double
		Dim FangOutStr As String
		Dim StepNo As Double
		
		On Error GoTo ErrorHandler
		
		Moji = DEFINI.LensHeadder & ControlChars.CrLf & ControlChars.CrLf
		' RayInterFace 4 selects the geometric title, and 6 or 61 the diffraction title. For any
		' other value Word is still unset, so only a line break follows the header.
		If ComAnalysis.Language = "ENG" Then 
			If ComAnalysis.RayInterFace = 4 Then 
				Word = "***** Geometric MTF *****"
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
				Word = "***** Diffraction MTF *****"
				If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispPVopdLim = 1 Then 
					Word = Word & "(Upper limit PV-OPD for Diffraction Calculation = " & VB6.Format(ComAnalysis.PVopdLim, "0.0") & " wave)"
				End If 
			End If 
		Else 
			If ComAnalysis.RayInterFace = 4 Then 
				Word = "***** 幾何光学的MTF *****"
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
				Word = "***** 波動光学的MTF *****"
				If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispPVopdLim = 1 Then 
					Word = Word & "(Diff適用の上限PV-OPD指定値=" & VB6.Format(ComAnalysis.PVopdLim, "0.0") & "λ)"
				End If 
			End If 
		End If 
		
		Moji = Moji & Word & ControlChars.CrLf
		
		' SPDwaveNbr 0 lists all DEFINI.Nwave wavelengths; any other value limits the columns to
		' index 1. The range is stored on ComAnalysis, not locally.
		If ComAnalysis.SPDwaveNbr = 0 Then 
			ComAnalysis.iwStart = 1
			ComAnalysis.iwEnd = DEFINI.Nwave
		Else 
			ComAnalysis.iwStart = 1
			ComAnalysis.iwEnd = 1
		End If 
		
		Dxy = DEFINI.RayObjYV
		If Dxy = 0 Then 
			Word = VB6.Format(Dxy, "0.000")
		Else
			' Magnitudes of 1000 or more, or 0.001 or less, switch to exponent form: 0.0005 prints
			' as 5.000E-04 and 2500 as 2.500E+03. An exact zero is tested first so it prints as
			' 0.000.
			If System.Math.Abs(Dxy) >= 1000 Or System.Math.Abs(Dxy) <= 0.001 Then 
				Word = VB6.Format(Dxy, "0.000E+00")
			Else 
				Word = VB6.Format(Dxy, "0.000")
			End If 
		End If 
		
		' With ray aiming on and |Th(0)| at least 1e8, the field is shown in degrees as FANG
		' scaled by the fraction.
		If ComAnalysis.RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then 
			If ComAnalysis.Language = "ENG" Then 
				Moji = Moji & "Fractional Field = " & Word & "(" & VB6.Format(ComAnalysis.FANG * Dxy, "0.000") & "deg)"
			Else 
				Moji = Moji & "半画角比率＝" & Word & "(" & VB6.Format(ComAnalysis.FANG * Dxy, "0.000") & "度)"
			End If 
		Else 
			' Otherwise the value defaults to SCY0 times the fraction, labelled mm. When |Th(0)|
			' reaches 1e8 it becomes an angle that scales the tangent, not the angle itself:
			' fraction 0.5 with FANG 20 gives atan(0.5*tan 20°) = 10.314 deg, not 10.
			FangOut = ComAnalysis.SCY0 * DEFINI.RayObjYV
			If System.Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then FangOut = System.Math.Atan(DEFINI.RayObjYV * System.Math.Tan(ComAnalysis.FANG / 180 * Pi)) * 180 / Pi
			If FangOut = 0 Then 
				FangOutStr = VB6.Format(FangOut, "0.000")
			Else
				If System.Math.Abs(FangOut) >= 1000 Or System.Math.Abs(FangOut) <= 0.001 Then 
					FangOutStr = VB6.Format(FangOut, "0.000E+00")
				Else 
					FangOutStr = VB6.Format(FangOut, "0.000")
				End If 
			End If 
			If ComAnalysis.Language = "ENG" Then 
				' The unit label repeats the 1e8 test used for FangOut, so mm or deg always
				' matches how the value was computed.
				If System.Math.Abs(DEFINI.Th(0)) < 100000000.0 Then 
					Moji = Moji & "Fractional Field = " & Word & "(" & FangOutStr & "mm)"
				Else 
					Moji = Moji & "Fractional Field = " & Word & "(" & FangOutStr & "deg)"
				End If 
			Else 
				If System.Math.Abs(DEFINI.Th(0)) < 100000000.0 Then 
					Moji = Moji & "物体高比率＝" & Word & "(" & FangOutStr & "mm)"
				Else 
					Moji = Moji & "物体高比率＝" & Word & "(" & FangOutStr & "度)"
				End If 
			End If 
		End If 
		
		Moji = Moji & ControlChars.CrLf
		
		Dxy = DEFINI.ChiefMemory(1)
		If Dxy = 0 Then 
			Word = VB6.Format(Dxy, "0.000")
		Else
			If System.Math.Abs(Dxy) >= 1000 Or System.Math.Abs(Dxy) <= 0.001 Then 
				Word = VB6.Format(Dxy, "0.000E+00")
			Else 
				Word = VB6.Format(Dxy, "0.000")
			End If 
		End If 
		' Diffraction modes can append the absolute reference sphere radius. IRefSphereImgPos 2
		' prints INF instead of SphereImR.
		If ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
			If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispRefSPH = 1 Then 
				If ComAnalysis.Language = "ENG" Then 
					If ComAnalysis.IRefSphereImgPos = 2 Then 
						Word = Word & " (Reference Sphere Radius at image space = INF)"
					Else 
						Dxy = System.Math.Abs(ComAnalysis.SphereImR)
						Word = Word & " (Reference Sphere Radius at image space = " & VB6.Format(Dxy, "0.000E+00") & ")"
					End If 
				Else 
					If ComAnalysis.IRefSphereImgPos = 2 Then 
						Word = Word & " (像側参照球面R = INF)"
					Else 
						Dxy = System.Math.Abs(ComAnalysis.SphereImR)
						Word = Word & " (像側参照球面R = " & VB6.Format(Dxy, "0.000E+00") & ")"
					End If 
				End If 
			End If 
		End If 
		
		If ComAnalysis.Language = "ENG" Then 
			Moji = Moji & "Image Height = " & Word & ControlChars.CrLf
		Else 
			Moji = Moji & "像高＝" & Word & ControlChars.CrLf
		End If 
		
		Dxy = ComAnalysis.DefocusZ
		If Dxy = 0 Then 
			Word = VB6.Format(Dxy, "0.0000")
		Else
			If System.Math.Abs(Dxy) >= 1000 Or System.Math.Abs(Dxy) <= 0.001 Then 
				Word = VB6.Format(Dxy, "0.000E+00")
			Else 
				Word = VB6.Format(Dxy, "0.0000")
			End If 
		End If 
		If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispBfPos = 1 Then 
			If ComAnalysis.Language = "ENG" Then 
				Moji = Moji & "Image Position: "
			Else 
				Moji = Moji & "基準像面位置："
			End If 
			' When Th(Msurf) is negative, its own minus sign takes the place of the plus: 50.000
			' and -0.200 print as 50.000-0.200.
			If DEFINI.Th(DEFINI.Msurf) >= 0 Then 
				Moji = Moji & "TH(" & DEFINI.Msurf - 1 & ") + Th(" & DEFINI.Msurf & ") = " & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & ControlChars.CrLf
			Else 
				Moji = Moji & "TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & ControlChars.CrLf
			End If 
		End If 
		If ComAnalysis.Language = "ENG" Then 
			Moji = Moji & "Focus Shift = " & Word & ControlChars.CrLf & ControlChars.CrLf
		Else 
			Moji = Moji & "デフォーカス量＝" & Word & ControlChars.CrLf & ControlChars.CrLf
		End If 
		
		If ComAnalysis.Language = "ENG" Then 
			Moji = Moji & "  Wave  "
		Else 
			Moji = Moji & "  波長  "
		End If 
		For i = ComAnalysis.iwStart To ComAnalysis.iwEnd
			Word = VB6.Format(ComAnalysis.WaveLen(i), "0.000000")
			' Re-formatting the already formatted string with @ placeholders right-aligns it in an
			' 8-character column, so the values sit under their header.
			Word = VB6.Format(Word, "@@@@@@@@")
			If i = ComAnalysis.iwEnd Then 
				Moji = Moji & "  " & Word & ControlChars.CrLf
			Else 
				Moji = Moji & "  " & Word
			End If 
		Next 

		If ComAnalysis.Language = "ENG" Then 
			Moji = Moji & "  Weight"
		Else 
			Moji = Moji & "  荷重  "
		End If 
		For i = ComAnalysis.iwStart To ComAnalysis.iwEnd
			Word = VB6.Format(ComAnalysis.WaveWgt(i), "0.000")
			Word = VB6.Format(Word, "@@@@@@@@")
			If i = ComAnalysis.iwEnd Then 
				Moji = Moji & "  " & Word & ControlChars.CrLf
			Else 
				Moji = Moji & "  " & Word
			End If 
		Next 

		Moji = Moji & ControlChars.CrLf
		Moji = Moji & "   No."
		Moji = Moji & " Cycles/mm"
		Moji = Moji & "           T-MTF"
		Moji = Moji & "           S-MTF" & ControlChars.CrLf
		
		' Rows run from step 0 through MTFstepNbr inclusive, so there are MTFstepNbr + 1 rows.
		' StepNo is a Double and is converted with CInt to index MtfFrequency and MTFG.
		For StepNo = 0 To ComAnalysis.MTFstepNbr
			Word = VB6.Format(StepNo, "####0")
			Word = VB6.Format(Word, "@@@@@@")
			Moji = Moji & Word
			Dxy = ComAnalysis.MtfFrequency(CInt(StepNo))
			Word = VB6.Format(Dxy, "0.00")
			Word = VB6.Format(Word, "@@@@@@@@@@")
			Moji = Moji & Word
			' MTFG row 1 feeds the T-MTF column and row 2 the S-MTF column. Geometric mode prints
			' the magnitude for either ray aiming setting, while the diffraction modes keep the
			' sign.
			If ComAnalysis.RayInterFace = 4 And ComAnalysis.RayAiming = 0 Then 
				Dxy = System.Math.Abs(ComAnalysis.MTFG(1, CInt(StepNo)))
			ElseIf ComAnalysis.RayInterFace = 4 And ComAnalysis.RayAiming = 1 Then 
				Dxy = System.Math.Abs(ComAnalysis.MTFG(1, CInt(StepNo)))
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
				Dxy = ComAnalysis.MTFG(1, CInt(StepNo))
			End If 
			If Dxy = 0 Then 
				Word = VB6.Format(Dxy, "########0.000000")
			Else
				' MTF values use wider limits than the header fields: exponent form starts at
				' 99999.99999 and above or 0.00001 and below. So 0.000004 prints as 4.000E-06 and
				' 0.5 as 0.500000.
				If System.Math.Abs(Dxy) >= 99999.99999 Or System.Math.Abs(Dxy) <= 0.00001 Then 
					Word = VB6.Format(Dxy, "0.000E+00")
				Else 
					Word = VB6.Format(Dxy, "########0.000000")
				End If 
			End If 
			' Right-aligns the value in a 16-character column under the T-MTF heading.
			Word = VB6.Format(Word, "@@@@@@@@@@@@@@@@")
			Moji = Moji & Word
			
			If ComAnalysis.RayInterFace = 4 And ComAnalysis.RayAiming = 0 Then 
				Dxy = System.Math.Abs(ComAnalysis.MTFG(2, CInt(StepNo)))
			ElseIf ComAnalysis.RayInterFace = 4 And ComAnalysis.RayAiming = 1 Then 
				Dxy = System.Math.Abs(ComAnalysis.MTFG(2, CInt(StepNo)))
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
				Dxy = ComAnalysis.MTFG(2, CInt(StepNo))
			End If 
			If Dxy = 0 Then 
				Word = VB6.Format(Dxy, "########0.000000")
			Else
				If System.Math.Abs(Dxy) >= 99999.99999 Or System.Math.Abs(Dxy) <= 0.00001 Then 
					Word = VB6.Format(Dxy, "0.000E+00")
				Else 
					Word = VB6.Format(Dxy, "########0.000000")
				End If 
			End If 
			Word = VB6.Format(Word, "@@@@@@@@@@@@@@@@")
			Moji = Moji & Word & ControlChars.CrLf
		Next 
		
		' The base cut-off is 2·NA/λ, with the wavelength multiplied by 0.001. Over all
		' wavelengths with a nonzero weight the largest result is kept, which comes from the
		' shortest such wavelength. For example, NA 0.1 and wavelength 0.5 give 2*0.1/0.0005 =
		' 400. If every weight is zero, fs stays 0.
		MtfNA = ComAnalysis.ImgNA
		If ComAnalysis.SPDwaveNbr = 0 Then 
			ComAnalysis.iwStart = 1
			ComAnalysis.iwEnd = DEFINI.Nwave
			fs = 0
			For i = 1 To DEFINI.Nwave
				If ComAnalysis.WaveWgt(i) <> 0 Then 
					fx = 2 * MtfNA / (ComAnalysis.WaveLen(i) * 0.001)
					If fx > fs Then fs = fx
				End If 
			Next 
		Else 
			fs = 2 * MtfNA / (ComAnalysis.WaveLen(1) * 0.001)
		End If 
		
		' ChiefMemory(12) scales the base frequency, cubed for MtfCutFrec1 and linearly for
		' MtfCutFrec2. With 0.9 and fs 400 they come to 291.6 and 360.
		MtfCutFrec1 = fs * ((DEFINI.ChiefMemory(12)) ^ 3.0#)
		MtfCutFrec2 = fs * (DEFINI.ChiefMemory(12))
		
		Dxy = MtfCutFrec1
		If Dxy = 0 Then 
			Word = VB6.Format(Dxy, "0.00")
		Else
			If System.Math.Abs(Dxy) >= 99999.99999 Or System.Math.Abs(Dxy) <= 0.00001 Then 
				Word = VB6.Format(Dxy, "0.00E+00")
			Else 
				Word = VB6.Format(Dxy, "0.00")
			End If 
		End If 
		If ComAnalysis.Language = "ENG" Then 
			Word = "Cut-Off Frequency = " & Word & " Cycles/mm"
		Else 
			Word = "遮断周波数 = " & Word & " Cycles/mm"
		End If 
		
		' The line appended to the report shows |MtfCutFrec2|, with two decimals or in exponent
		' form past the same limits as the MTF columns.
		Dxy = System.Math.Abs(MtfCutFrec2)
		If Dxy = 0 Then 
			Word = VB6.Format(Dxy, "0.00")
		Else
			If System.Math.Abs(Dxy) >= 99999.99999 Or System.Math.Abs(Dxy) <= 0.00001 Then 
				Word = VB6.Format(Dxy, "0.00E+00")
			Else 
				Word = VB6.Format(Dxy, "0.00")
			End If 
		End If 
		If ComAnalysis.Language = "ENG" Then 
			Word = "Cut-Off Frequency = " & Word & " Cycles/mm"
		Else 
			Word = "遮断周波数 = " & Word & " Cycles/mm"
		End If 
		
		Moji = Moji & Word & ControlChars.CrLf
		
		' Only flag 0 copies to the clipboard and calls GmtfOut. GmtfOut calls back with 1, and
		' that flag must stay nonzero or the two methods would call each other without end.
		If WindowOutFlag = 0 Then 
			My.Computer.Clipboard.Clear()
			My.Computer.Clipboard.SetText(Moji)
			' The cursor is reset before the message box so the user sees a normal pointer while
			' the dialog is open.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			If ComAnalysis.Language = "ENG" Then 
				Word = "Copied to clipboard." & ControlChars.CrLf
			Else 
				Word = "クリップボードに表示内容をコピーしました。" & ControlChars.CrLf
			End If 
			MsgBox(Word, MsgBoxStyle.OkOnly, DEFINI.AppName)

			GmtfOut()
		End If 
		
		Exit Sub
		
' Any runtime error above jumps here. The cursor is reset and a message names this routine; error
' 76 (path not found) gets its own text.
ErrorHandler: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		If ComAnalysis.Language = "ENG" Then 
			If VB.Err.Number = 76 Then 
				MsgBox("File Path no found.--rout.gmtfclip" & ControlChars.CrLf & FocusPos, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else 
				MsgBox("Unexpected Error ocurred.--rout.gmtfclip", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If 
		Else 
			If VB.Err.Number = 76 Then 
				MsgBox("パスが見つかりません。--rout.gmtfclip" & ControlChars.CrLf & FocusPos, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else 
				MsgBox("予期しないエラーが発生しました--rout.gmtfclip", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If 
		End If 
		
	End Sub
	
	''' <summary>
	''' Draws the report as text on DrawP's AutoRedraw graphics. It clears the surface to white,
	''' sets the window title, enlarges DrawP if needed, gets the text from GmtfClip with flag 1 and
	''' draws it. The font and brush are disposed on both exit paths.
	''' </summary>
	Private Sub GmtfOut()

		Dim Dxy, Dxy1, Dxy2 As Double
		Dim Word As String
		Dim i, k, iwSt, iwEd, j As Short
		Dim OneLine As String
		Dim DefocusPos, Mtf1, Mtf2, FsF, Mtfs, FsX, FsY, MtfNA, MtfCutFrec1, MtfCutFrec2 As Double
		Dim FocusPos As String
		Dim Moji As String
		
		Dim Graph As Graphics = AutoRedraw(DrawP)
		Dim midasiFont As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		Dim RectangleB As SolidBrush = New SolidBrush(Color.Black)
		Dim msrSize As SizeF = New SizeF
		Dim sngY, sngX, sngHeight, sngWidth, p As Single
		Dim sw, sh As Single
		Dim Barlw, Barlh, Ymax As Double
		Dim VPxNum, n As Short
		Dim wMtf As Single
		Dim NetBrayY, NetBrayX, Brayu As Double
		Dim RedPenPitchY, CyanPenPitchY, BluePenPitchY, BlackPenPitchY, YellowPenPitchY, YellowPenPitchX, MagentaPenPitchY, MagentaPenPitchX As Single
		Dim RedPenPosY, CyanPenPosY, BluePenPosY, BlackPenPosY, YellowPenPosY, YellowPenPosX, MagentaPenPosY, MagentaPenPosX, PenposY, PenposX As Single
		Dim RedPenPitchRY, CyanPenPitchRY, BluePenPitchRY, BlackPenPitchRY, YellowPenPitchRY, YellowPenPitchRX, MagentaPenPitchRY, MagentaPenPitchRX As Single
		Dim RedPenPitchIY, CyanPenPitchIY, BluePenPitchIY, BlackPenPitchIY, YellowPenPitchIY, YellowPenPitchIX, MagentaPenPitchIY, MagentaPenPitchIX As Single
		Dim OffsetSngx, OffsetSngY, OffsetSngR, OffsetSngI, OffsetSngX1, OffsetSngY1, OffsetSngX2, OffsetSngY2 As Single
		Dim stmp, msrSize2 As SizeF
		Dim FocusShiftWORD As String
		
		On Error GoTo ErrorHandler
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' Sets the same wavelength range as GmtfClip before any drawing starts.
		If ComAnalysis.SPDwaveNbr = 0 Then 
			ComAnalysis.iwStart = 1
			ComAnalysis.iwEnd = DEFINI.Nwave
		Else 
			ComAnalysis.iwStart = 1
			ComAnalysis.iwEnd = 1
		End If 
		
		Graph.Clear(Color.White)

		' The title follows the same rule as the report heading; another RayInterFace value leaves
		' the existing title unchanged.
		If ComAnalysis.Language = "ENG" Then
			If ComAnalysis.RayInterFace = 4 Then
				Me.Text = "Geometric MTF"
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then
				Me.Text = "Diffraction MTF"
			End If
		Else
			If ComAnalysis.RayInterFace = 4 Then
				Me.Text = "幾何光学的MTF"
			ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then
				Me.Text = "波動光学的MTF"
			End If
		End If

		' The header, padded with a line break on each side, is measured only to get the line
		' height Barlh. This Moji is replaced when GmtfClip writes into it.
		Moji = vbCrLf & DEFINI.LensHeadder & vbCrLf
		msrSize = Graph.MeasureString(Moji, midasiFont)
		Barlw = msrSize.Width : Barlh = msrSize.Height
		sngX = 0
		sngY = Barlh * 1.1 * 2
		' Height estimate: DefocusPos is Barlh*3.3, times MTFstepNbr, times 1.2. With Barlh 40 and
		' 20 steps this gives 132*20*1.2 = 3168. DrawP is only ever enlarged here, never shrunk.
		DefocusPos = sngY + Barlh * 1.1
		Ymax = DefocusPos * ComAnalysis.MTFstepNbr * 1.2
		If Ymax >= DrawP.Height Then DrawP.Height = CInt(Ymax)
		
		' Flag 1 returns the text only, with no clipboard copy and no further call back into this
		' method.
		GmtfClip(Moji, 1)
		
		' Starts the text half a line height in from the top-left corner.
		sngX = Barlh * 0.5
		sngY = Barlh * 0.5
		Graph.DrawString(Moji, midasiFont, Brushes.Black, sngX, sngY)
		
		midasiFont.Dispose()
		RectangleB.Dispose()
		Exit Sub
		
' Shares GmtfClip's message scheme. It also disposes the font and brush itself, because the normal
' exit that disposes them was skipped.
ErrorHandler: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		If ComAnalysis.Language = "ENG" Then 
			If VB.Err.Number = 76 Then 
				MsgBox("File Path not found.--Rout-GmtfOut" & ControlChars.CrLf & FocusPos, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else 
				MsgBox("Unexpected Error ocurred.--Rout-GmtfOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If 
		Else 
			If VB.Err.Number = 76 Then 
				MsgBox("パスが見つかりません。--Rout-GmtfOut" & ControlChars.CrLf & FocusPos, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else 
				MsgBox("予期しないエラーが発生しました--Rout-GmtfOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If 
		End If 
		midasiFont.Dispose()
		RectangleB.Dispose()
	End Sub
End Class
