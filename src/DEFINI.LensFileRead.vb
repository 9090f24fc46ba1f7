' Loads a lens data file, already open as file number 5, into the module's global surface arrays
' and then shows the lens grid on the main form. InZdt reads a header line, then a value that is
' either a format version or a surface count, then the wavelength count, and after that one record
' per surface from 0 to Msurf. The record layout depends on MiviroVtype and on MosOrZdt. Each
' failed check closes file 5, sets a nonzero InZdtError and skips the rest. PickUpReadSet copies
' radius, thickness or glass and index data from a reference surface, scaled by a coefficient.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module DEFINI
	Sub InZdt(ByRef MosOrZdt As Object, ByRef InZdtError As Object)
		Dim LensVerMsg As String
		Dim LenChar(8) As String
		Dim KaiStr As String = ""
		Dim Ci As Short
		Dim Ci2 As Short
		Dim Cj As Short
		Dim Istr As String
		Dim ZdtStr As String
		Dim GLnameStr As String
        Dim SpCharStr As String
        Dim RnStr(5) As String
        Dim ClapStr As String
		Dim UclapStr As String
		Dim IClapStr As String
        Dim CAcomStr As String
		Dim SpComStr As String
		Dim RRG As String = ""
		Dim SurfNoStr As String = ""
		' The caller reads InZdtError to learn which check failed: 1 missing header, 2 surface
		' count out of range, 3 over the Lite limit, 4 bad wavelength count, 5 surface number
		' mismatch.
		InZdtError = 0
		GraphReportExeCount = 0

        'ADD start *******************************************************************Ver 3.6Date110302
        MIVIRO.Lens.Visible = False
		'ADD end   *******************************************************************Ver 3.6Date110302
        LensHeadder = LineInput(5)
		' An empty first line means the file has no lens identifier, so nothing else is read.
		If LensHeadder = "" Then
			If Language = "ENG" Then
				MsgBox("Identifier for lens not defined.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("レンズデータ識別名が定義されていません。", MsgBoxStyle.OkOnly, AppName)
			End If
            FileClose(5)
			InZdtError = 1
        Else

            MIVIRO.AspDataName.Text = LensHeadder
            Input(5, MiviroVtype)
            ' The first value after the header holds either a format version (330 or more) or, in
            ' older files, the surface count itself. Those older files get MiviroVtype 0 so the later
            ' version tests read them as the oldest layout.
            If MiviroVtype >= 330 Then
                Input(5, Msurf)
                Input(5, Nwave)
            Else
                Msurf = MiviroVtype
                MiviroVtype = 0
                Input(5, Nwave)
            End If

            ' The trial build allows at most 10 surfaces and the full build 99, as tested against
            ' Msurf - 1 below.
            If TrialFlag = 1 Then
                LensUpLimNbr = 10
            Else
                LensUpLimNbr = 99
            End If
            ' For example, Msurf 12 in the trial build gives 11 > 10, so the file is rejected with
            ' code 2.
            If (Msurf - 1) < LensLoLimNbr Or (Msurf - 1) > LensUpLimNbr Then
                If Language = "ENG" Then
                    MsgBox("Nbr of surfaces should be >= " & CStr(LensLoLimNbr) & "." & vbCrLf _
                           & "and <= " & CStr(LensUpLimNbr) & ".")
                Else
                    MsgBox("面数が適切ではありません" & vbCrLf & " （下限は" & CStr(LensLoLimNbr) _
                         & "、上限は" & CStr(LensUpLimNbr) & "です）" & vbCrLf & "あるいはデータ書式が適切ではありません", _
                        MsgBoxStyle.OkOnly, AppName)
                End If
                FileClose(5)
                InZdtError = 2
                GoTo Exit_Sub1
            End If
            ' This branch needs no jump, because all further reading sits in the Else part.
            If DemoFlag <> 0 And (Msurf - 1) > DemoLimLensNbr2 Then
                If Language = "ENG" Then
                    MsgBox("Invalid number of lens surfaces, or Invalid data format.")
                Else
                    MsgBox("面数が適切ではありません" & vbCrLf & " （Lite版の上限は" _
                         & CStr(DemoLimLensNbr2) & "です）" & vbCrLf & "あるいはデータ書式が適切ではありません", _
                        MsgBoxStyle.OkOnly, AppName)
                End If
                FileClose(5)
                InZdtError = 3
            Else
                ' Files of format 330 or later may carry up to 5 wavelengths; older files allow at
                ' most 3.
                If MiviroVtype >= 330 Then
                    If (Nwave < 1) Or (Nwave > 5) Then
                        If Language = "ENG" Then
                            MsgBox("Invalid number of wavelengths.(Max.5)", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("波長数の入力値が適切ではありません" & vbCrLf _
                             & "(現在、1～5 が入力値として許されます）", MsgBoxStyle.OkOnly, AppName)
                        End If
                        FileClose(5)
                        InZdtError = 4
                        GoTo Exit_Sub1
                    End If
                Else
                    If (Nwave < 1) Or (Nwave > 3) Then
                        If Language = "ENG" Then
                            MsgBox("Invalid number of wavelengths.(Max.3)", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("波長数の入力値が適切ではありません" & vbCrLf _
                                  & "(現在、1, 2, または 3 が入力値として許されます）", MsgBoxStyle.OkOnly, _
                                  AppName)
                        End If
                        FileClose(5)
                        InZdtError = 4
                        GoTo Exit_Sub1
                    End If
                End If
                ' The three columns cleared here match the three iRTG kinds that PickUpReadSet
                ' handles.
                For Ci = 0 To Msurf
                    For Ci2 = 1 To 3
                        PickRefSurf(Ci, Ci2) = 0
                        PickCoef(Ci, Ci2) = 0
                    Next Ci2
                Next Ci
                ' Solve flags and values are cleared only for surfaces 1 to Msurf; surface 0 keeps
                ' whatever it held.
                For Ci = 1 To Msurf
                    iSolvCv(Ci) = 0
                    iSolvTh(Ci) = 0
                    CvSolV(Ci) = 0
                    ThSolV(Ci) = 0
                Next Ci
                Ci = 0
                ' Every field is reset at the top of each record, so a field that an older layout
                ' lacks ends as 0 or empty instead of carrying over the previous surface's value.
                ' Reflection and asphere data are zeroed here, and this loop never sets them.
                Do While Ci <= Msurf
                    'LOOP1
                    'CH20 2001.12.15
                    ZdtStr = ""
                    Istr = ""
                    GLnameStr = ""
                    SpCharStr = ""
                    For Cj = 1 To 5
                        RnStr(Cj) = ""
                    Next Cj
                    ClapStr = ""
                    UclapStr = ""
                    IClapStr = ""
                    CAcomStr = ""
                    SpComStr = ""
                    IREFL(Ci) = 0
                    IASPV(Ci) = 0
                    Conic(Ci) = 0
                    ASPV(Ci, 1) = 0
                    ASPV(Ci, 2) = 0
                    ASPV(Ci, 3) = 0
                    ASPV(Ci, 4) = 0
                    KaiStr = ""
                    KaiStr = LineInput(5)

                    ' s_pointer is reset to 0 each time a new line is put in KaiStr, before
                    ' nextString reads from it.
                    s_pointer = 0
                    ' With MosOrZdt 0 a line starts with radius and thickness. With 1 it starts
                    ' with an optional "RTG" token, then a surface number that must equal the
                    ' record index; the third record, for example, must carry 2.
                    If MosOrZdt = 0 Then
                        nextString(KaiStr, ZdtStr)
                        nextString(KaiStr, Istr)
                    ElseIf MosOrZdt = 1 Then
                        nextString(KaiStr, RRG)
                        If RRG = "RTG" Then
                            nextString(KaiStr, SurfNoStr)
                        Else
                            SurfNoStr = RRG
                        End If
                        nextString(KaiStr, ZdtStr)
                        nextString(KaiStr, Istr)
                        ' Val of a non-numeric token gives 0, so such a token passes this check
                        ' only on surface 0.
                        If Ci <> Val(SurfNoStr) Then
                            If Language = "ENG" Then
                                MsgBox("Invalid surface number." & SurfNoStr, MsgBoxStyle.OkOnly, AppName)

                            Else
                                MsgBox("面番号の入力値" & SurfNoStr & "が適切ではありません", MsgBoxStyle.OkOnly, AppName)
                            End If
                            FileClose(5)
                            InZdtError = 5
                            GoTo Exit_Sub1

                        End If
                    End If

                    ' The glass name (format 330 on) and the special character field (331 on)
                    ' follow on the same line.
                    If MiviroVtype >= 330 Then
                        nextString(KaiStr, GLnameStr)
                        If MiviroVtype >= 331 Then
                            nextString(KaiStr, SpCharStr)
                        End If
                    End If
                    'CH20 2001.12.15
                    If MiviroVtype >= 331 Then
                        KaiStr = ""
                        KaiStr = LineInput(5)
                        s_pointer = 0
                        nextString(KaiStr, RRG) 'for JAPANESE WINDOWS 811205
                    End If
                    ' Only Nwave index tokens are read. The rest of RnStr stays empty, so Val
                    ' turns those indices into 0.
                    For Cj = 1 To Nwave
                        nextString(KaiStr, RnStr(Cj))
                    Next Cj
                    ' Format 331 adds a third line: one skipped token, then three aperture values
                    ' and two comment strings. Format 330 has only the clear aperture, at the end
                    ' of the first line. Older files leave all of these at 0 or empty.
                    If MiviroVtype >= 331 Then
                        KaiStr = ""
                        KaiStr = LineInput(5)
                        s_pointer = 0
                        nextString(KaiStr, RRG) 'for JAPANESE WINDOWS 811205
                        nextString(KaiStr, ClapStr)
                        nextString(KaiStr, UclapStr)
                        nextString(KaiStr, IClapStr)
                        nextString(KaiStr, CAcomStr)
                        nextString(KaiStr, SpComStr)

                    ElseIf MiviroVtype = 330 Then
                        nextString(KaiStr, ClapStr)
                    End If

                    ' Curvature is the reciprocal of the radius, so a radius of 50 gives cv 0.02.
                    ' A radius of 0 is kept as curvature 0 and avoids dividing by zero.
                    Rd(Ci) = Val(ZdtStr)
                    cv(Ci) = 0
                    If Not (Rd(Ci)) = 0 Then
                        cv(Ci) = 1 / (Rd(Ci))
                    End If
                    Th(Ci) = Val(Istr)
                    ' A zero thickness on surface 0 is replaced with a very large value.
                    If Ci = 0 And Th(Ci) = 0 Then
                        Th(Ci) = 1.0E+15
                    End If
                    For Cj = 1 To 5
                        Rn(Ci, Cj) = Val(RnStr(Cj))
                    Next Cj
                    GLname(Ci) = GLnameStr
                    Clap(Ci) = Val(ClapStr)
                    Uclap(Ci) = Val(UclapStr)
                    IClap(Ci) = Val(IClapStr)
                    CAcom(Ci) = CAcomStr
                    SPCom(Ci) = SpComStr
                    Ci = Ci + 1
                Loop
                ' 2014.5 freq domein start
                MTFfrqMax = 0
                MTFfrqInterval = 0
                SpdPlotScale = 0
                SPDstepV = 0
                SAscaleV = 0
                ASTscaleV = 0
                DISscaleV = 0
                COLscaleV = 0
                COMscaleV = 0
                ' 2014.5 freq domein end

                ' 2014.9 lens data
                InAddData()

                ' Files older than 330 trigger a notice, always shown in Japanese, that glass
                ' names can now be entered and should be filled in before saving again.
                If MiviroVtype < 330 Then
                    LensVerMsg = "新バージョンでは硝材名を入力することができます。"
                    LensVerMsg = LensVerMsg & "以前のバージョンには無い項目ですので、"
                    LensVerMsg = LensVerMsg & "データの再セーブ前に入力してください。"
                    MsgBox(LensVerMsg, MsgBoxStyle.OkOnly, AppName)
                End If

                ' File 5 stays open through InAddData and is closed only afterwards.
                FileClose(5)
                MIVIRO.Text = AppName + " " + ProgType + " [" + AspFilePath + "]"
                If DemoFlag <> 0 Then
                    MIVIRO.Text = AppName + " " + ProgType + " Lite [" + AspFilePath + "]"
                End If
                ' LensOrAsp is set to 1 before SSopen is called.
                LensOrAsp = 1
                SSopen()
                ' Each variable entry from 0 to Nvariab gets a "V" in its surface's column of the
                ' grid: column 1 for CV, CC and AD to AG, column 3 for TH, column 5 for N1 and NV.
                ' Other types are left unmarked.
                If Nvariab > 0 Then
                    Dim icva As Short
                    Dim CtTYP As String
                    For Ci = 0 To Nvariab

                        icva = jVariab(Ci)
                        CtTYP = VariabType(Ci)
                        If CtTYP = "CV" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "CC" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "AD" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "AE" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "AF" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "AG" Then
                            MIVIRO.Lens(1, icva).Value = "V"
                        ElseIf CtTYP = "TH" Then
                            MIVIRO.Lens(3, icva).Value = "V"
                        ElseIf CtTYP = "N1" Then
                            MIVIRO.Lens(5, icva).Value = "V"
                        ElseIf CtTYP = "NV" Then
                            MIVIRO.Lens(5, icva).Value = "V"
                        End If

                    Next Ci
                End If
                Dim Index, NT As Short
                ' A nonzero Index from ConfirmE leaves the sub with the grid still hidden and
                ' EditOpen unchanged.
                ConfirmE(NT, Index)
                If Index Then Exit Sub
                MIVIRO.Controls("Lens").Visible = True
                MIVIRO.Controls("AspDataLabel").Visible = True
                MIVIRO.Controls("AspDataName").Text = LensHeadder
                MIVIRO.Controls("AspDataName").Visible = True
                MIVIRO.Controls("Kakunin").Visible = True
                MIVIRO.Controls("LensListButton").Visible = True
                MIVIRO.Controls("EditorComment").Visible = True
                MIVIRO.Controls("LensDrawButton").Visible = True
                MIVIRO.Controls("TraButton").Visible = False
                ' Editing is marked open, with the edit line count starting at 0.
                EditOpen = 1
                NEditLines = 0
            End If
        End If
Exit_Sub1:
	End Sub
	''' <summary>
	''' iRTG 1 scales radius and curvature by tempCoef. With tempCoef -1 and a reference radius of
	''' 40, the result is radius -40 and curvature -0.025. Aspheric terms are scaled only when the
	''' reference surface has IASPV set, while the conic is copied unscaled. iRTG 2 scales
	''' thickness, and iRTG 3 copies the glass name and scaled indices. Any other iRTG changes
	''' nothing.
	''' </summary>
	Sub PickUpReadSet(ByRef isurf As Object, ByRef iRTG As Object, ByRef iRef As Object, ByRef tempCoef As Object)
		Dim Nw As Short
		If iRTG = 1 Then
			Rd(isurf) = tempCoef * Rd(iRef)
			cv(isurf) = tempCoef * cv(iRef)
			If IASPV(iRef) Then
				IASPV(isurf) = IASPV(iRef)
				Conic(isurf) = Conic(iRef)
				ASPV(isurf, 1) = tempCoef * ASPV(iRef, 1)
				ASPV(isurf, 2) = tempCoef * ASPV(iRef, 2)
				ASPV(isurf, 3) = tempCoef * ASPV(iRef, 3)
				ASPV(isurf, 4) = tempCoef * ASPV(iRef, 4)
			End If
		ElseIf iRTG = 2 Then 
			Th(isurf) = tempCoef * Th(iRef)
		ElseIf iRTG = 3 Then 
			GLname(isurf) = GLname(iRef)
			For Nw = 1 To Nwave
				' The index takes the magnitude of the scaled reference index and the sign of the
				' previous surface's index. With coefficient 1, reference 1.5 and previous index
				' -1.0, the result is -1.5.
				Rn(isurf, Nw) = Abs(tempCoef * Rn(iRef, Nw))
				If Rn(isurf - 1, Nw) < 0 Then
					Rn(isurf, Nw) = -Rn(isurf, Nw)
				End If
			Next Nw
		End If
	End Sub
End Module
