' Numeric routines for an optics form share module-level state: InnerZoom reads the surface range
' in InStartV and InEndV and the surface count in Msurf, while the key filters InpFloat and InpInt
' share TempText to save and restore a field's text. InnerZoom sums values over ranges of surfaces
' and finds two candidate solutions through helper routines. It then returns the candidate whose
' result lies closer to the current Th value of the range's last surface. The key filters build a
' control's text one keystroke at a time.
Option Strict Off
Option Explicit On
Module DEFINI
    Public InStartV As Short
    Public InEndV As Short
    Public TempText As String
    Public Msurf As Short
    ''' <summary>
    ''' Each check that fails shows the same warning (input data is unsuitable, review the
    ''' calculation conditions) and returns at once, leaving Thf and THB unchanged.
    ''' </summary>
    Public Sub InnerZoom(ByRef Back3 As Object, ByRef Thf As Object, ByRef THB As Object)
		Dim Szoom As Short
		Dim s1 As Short
		Dim SAs, SBe, TAs As Double
		Dim TBe As Double
		Dim BAs, BBe As Double
		Dim BpAs As Double
		Dim THf0 As Double
		Dim ZoomFlag As Short
		Dim ZAsFlag As Short
		Dim macrotext As String
		
		Dim Bet, Bef As Double
		Dim Aft, NowTHB0, NowThf0 As Double
		Dim TTh, TBet, TAft As Double
		
		Szoom = InStartV
		S1 = InEndV
		
		CalcTTL(SAs, 1, Msurf - 1)
		CalcTTL(SBe, 1, Szoom - 1)
		CalcTTL(TAs, Szoom, S1)
		CalcTTL(TBe, S1 + 1, Msurf - 1)

		' BAs is reset to the same large start value before each GetBack call, so both calls begin
		' from the same input.
		BAs = 10 ^ 15
		GetBack(1, Szoom - 1, BAs, SBe, BBe)

		' When the range ends at the last real surface, nothing follows it, so BpAs is zero.
		If S1 = Msurf - 1 Then
            BpAs = 0
        Else
			GetObj(S1 + 1, Msurf - 1, BpAs, Back3, TBe)
		End If
		
		THf0 = Th(Szoom - 1) + TAs + Th(S1) - BpAs - BBe
		GetZtestType(Szoom, S1, THf0, TAs, BBe, ZAsFlag, ZoomFlag)
		If (ZoomFlag <> 0) Then
            macrotext = "入力データが不適切です" & vbCrLf
            macrotext = macrotext & "算出条件の指定を再検討してください"
            MsgBox(macrotext, MsgBoxStyle.Exclamation, "インナーフォーカス")
            Exit Sub
        End If

        ' BpAs, BBe and THf0 are computed again after GetZtestType, in the same order as before,
        ' so the candidates below use fresh values.
        If S1 = Msurf - 1 Then
            BpAs = 0
        Else
            GetObj(S1 + 1, Msurf - 1, BpAs, Back3, TBe)
        End If
		BAs = 10 ^ 15
		GetBack(1, Szoom - 1, BAs, SBe, BBe)

		THf0 = Th(Szoom - 1) + TAs + Th(S1) - BpAs - BBe
		
		GetObjBack(Szoom, S1, THf0, TAs, NowTHB0, NowThf0, 1, ZoomFlag)
		If (ZoomFlag <> 0) Then
            macrotext = "入力データが不適切です" & vbCrLf
            macrotext = macrotext & "算出条件の指定を再検討してください"
            MsgBox(macrotext, MsgBoxStyle.Exclamation, "インナーフォーカス")
            Exit Sub
        End If

        Bef = BBe + NowTHB0
        Aft = NowThf0 + BpAs

		' Mode 2 gives the second candidate, which is kept in Bet and TAft.
		GetObjBack(Szoom, S1, THf0, TAs, NowTHB0, NowThf0, 2, ZoomFlag)
		If (ZoomFlag <> 0) Then
            macrotext = "入力データが不適切です" & vbCrLf
            macrotext = macrotext & "算出条件の指定を再検討してください"
            MsgBox(macrotext, MsgBoxStyle.Exclamation, "インナーフォーカス")
            Exit Sub
        End If

        Bet = BBe + NowTHB0
        TAft = NowThf0 + BpAs
        TTh = Math.Abs(Aft - Th(S1))
        TBet = Math.Abs(TAft - Th(S1))
		Thf = Bef
		THB = Aft
		' The candidate closer to Th(S1) wins, and a tie keeps mode 1: with Th(S1)=10, Aft=12 and
		' TAft=9, TTh=2 and TBet=1, so the mode 2 pair is returned.
		If TTh > TBet Then
			Thf = Bet
			THB = TAft
		End If

	End Sub
	Public Sub InpFloat(ByRef Object_Renamed As System.Windows.Forms.Control, ByRef YukoKeta As Object, ByRef key As String, ByRef MinusFlag As Short)
		Dim Length As Short

        ' If the text already reaches YukoKeta characters, it is saved and cleared, so the next
        ' key starts a new entry. Escape (Chr 27) then puts the saved text back.
        If Mid(Object_Renamed.Text, YukoKeta, 1) <> "" And TempText = "" Then TempText = Object_Renamed.Text : Object_Renamed.Text = ""
        If key = Chr(27) And TempText <> "" Then Object_Renamed.Text = TempText : TempText = "" : Exit Sub
		
		If key = Chr(8) Then
			
			Length = Len(Object_Renamed.Text)
			' Backspace on empty text changes nothing.
			If Length > 0 Then Object_Renamed.Text = Left(Object_Renamed.Text, Length - 1) Else Exit Sub
		ElseIf Len(Object_Renamed.Text) >= YukoKeta Then 
			Beep()
		ElseIf key >= "0" And key <= "9" Then 
			Object_Renamed.Text = Object_Renamed.Text & key
		ElseIf key = "." And InStr(Object_Renamed.Text, ".") = 0 Then 
			Object_Renamed.Text = Object_Renamed.Text & key
		ElseIf key = "-" Then 
			If Object_Renamed.Text = "" And MinusFlag = 1 Then 
				Object_Renamed.Text = Object_Renamed.Text & key
			ElseIf Right(Object_Renamed.Text, 1) = "e" Then 
				Object_Renamed.Text = Object_Renamed.Text & key
			ElseIf Right(Object_Renamed.Text, 1) = "E" Then 
				Object_Renamed.Text = Object_Renamed.Text & key
			Else
				Beep()
			End If
		ElseIf key = "e" Or key = "E" Then 
			If Object_Renamed.Text = "" Then 
				Object_Renamed.Text = key
			ElseIf InStr(1, Object_Renamed.Text, "e") = 0 And InStr(1, Object_Renamed.Text, "E") = 0 Then 
				Object_Renamed.Text = Object_Renamed.Text & key
			Else
				Beep()
			End If
		Else
			Beep()
		End If
	End Sub
    ''' <summary>
    ''' Works like InpFloat but accepts only digits and Backspace.
    ''' </summary>
    Public Sub InpInt(ByRef Object_Renamed As System.Windows.Forms.Control, ByRef YukoKeta As Object, ByRef key As String)
        Dim Length As Short
        If Mid(Object_Renamed.Text, YukoKeta, 1) <> "" And TempText = "" Then TempText = Object_Renamed.Text : Object_Renamed.Text = ""
        If key = Chr(27) And TempText <> "" Then Object_Renamed.Text = TempText : TempText = "" : Exit Sub
        If key = Chr(8) Then
			
			Length = Len(Object_Renamed.Text)
			If Length > 0 Then Object_Renamed.Text = Left(Object_Renamed.Text, Length - 1) Else Exit Sub
		ElseIf Len(Object_Renamed.Text) >= YukoKeta Then 
			Beep()
		ElseIf key >= "0" And key <= "9" Then 
			Object_Renamed.Text = Object_Renamed.Text & key
		Else
			Beep()
		End If
	End Sub
End Module
