' Loads maker glass catalogs from text files into shared per-maker arrays, turns the stored
' dispersion coefficients into refractive indices, and writes a matched glass's indices into the
' lens grid. ReadMfgCatalog opens the file, skips the header and "$" lines, and has ReadCoefWork
' split each line into a name, seven index fields and coefficient fields. It then stores them in
' the arrays for that maker and sets that maker's count. SearchCtlgFound matches a name against a
' name array and, for each wavelength, calls the maker's RnCoef function with the matched row. The
' catalog must be read first, and row i of the name array must be the same row of that maker's
' coefficient array.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis

    '*** CommonProcedures
    ' SearchCtlgFound
    ' RnCoefOHARA
    ' RnCoefSCHOTT
    ' RnCoefHIKARI
    ' RnCoefHOYA
    ' RnCoefSUMITA
    ' ReadMfgCatalog
    ' ReadCoefWork


    '****************************CommonVariables****************

    ' glass catalog

    '
    '**********************************************************

    Public Sub SearchCtlgFound(ByRef TestName As String, ByRef NbrWork As Short, ByRef MfgWork As String, ByRef WorkName() As String, ByRef WorkIndex(,) As Double, ByRef Workcoef(,) As Double, ByRef FoundMakerCatalog As Short)
        ' This routine searches and reads the selected glass material catalog.

        Dim mr As Short, wv As Double
        Dim i As Short
        Dim Ns As Double


        ' The first match wins because of Exit For, so a duplicate name resolves to its lowest
        ' row. The match ignores case through UCase, and TestName is then replaced by the
        ' catalog's spelling.
        For i = 1 To NbrWork
            If UCase(TestName) = UCase(WorkName(i)) Then
                ' The grid is hidden while its cells are rewritten and shown again after the loop.
                MIVIRO.Lens.Visible = False
                ' All three branches compute the same per-wavelength indices; the test on the
                ' first wavelength only chooses which branch runs.
                If Abs(WaveLen(1) - 0.58756) < 0.0001 Then
                    For mr = 1 To Nwave
                        wv = WaveLen(mr)
                        ' If MfgWork is none of the five names, no Case matches and Ns keeps its
                        ' previous value, which is 0 on the first wavelength.
                        Select Case MfgWork
                            Case "SCHOTT"
                                Ns = RnCoefSCHOTT(i, wv)
                            Case "HOYA"
                                Ns = RnCoefHOYA(i, wv)
                            Case "OHARA"
                                Ns = RnCoefOHARA(i, wv)
                            Case "HIKARI"
                                Ns = RnCoefHIKARI(i, wv)
                            Case "SUMITA"
                                Ns = RnCoefSUMITA(i, wv)
                        End Select
                        ' The sign follows the preceding surface. For example, a previous index of
                        ' -1.0 and a computed 1.5168 give -1.5168, so iSearchSurf must be at least
                        ' 1.
                        If Rn(iSearchSurf - 1, mr) < 0.0 Then Ns = -Ns
                        Rn(iSearchSurf, mr) = Ns
                        ' The column for wavelength mr is jGnameColumn+1+mr; for example,
                        ' jGnameColumn 3 and mr 1 give column 5.
                        MIVIRO.Lens.Item(jGnameColumn + 1 + mr, iSearchSurf).Value = LenDot6format(Ns)
                    Next mr
                    TestName = WorkName(i)
                    ' The flag is set only on a match, so the caller has to initialize it before
                    ' the call.
                    FoundMakerCatalog = 1
                    MIVIRO.Lens.Visible = True
                    Exit For
                ElseIf Abs(WaveLen(1) - 0.54607) < 0.0001 Then
                    For mr = 1 To Nwave
                        wv = WaveLen(mr)
                        Select Case MfgWork
                            Case "SCHOTT"
                                Ns = RnCoefSCHOTT(i, wv)
                            Case "HOYA"
                                Ns = RnCoefHOYA(i, wv)
                            Case "OHARA"
                                Ns = RnCoefOHARA(i, wv)
                            Case "HIKARI"
                                Ns = RnCoefHIKARI(i, wv)
                            Case "SUMITA"
                                Ns = RnCoefSUMITA(i, wv)
                        End Select
                        If Rn(iSearchSurf - 1, mr) < 0.0 Then Ns = -Ns
                        Rn(iSearchSurf, mr) = Ns
                        MIVIRO.Lens.Item(jGnameColumn + 1 + mr, iSearchSurf).Value = LenDot6format(Ns)
                    Next mr
                    TestName = WorkName(i)
                    FoundMakerCatalog = 1
                    MIVIRO.Lens.Visible = True
                    Exit For
                Else
                    For mr = 1 To Nwave
                        wv = WaveLen(mr)
                        Select Case MfgWork
                            Case "SCHOTT"
                                Ns = RnCoefSCHOTT(i, wv)
                            Case "HOYA"
                                Ns = RnCoefHOYA(i, wv)
                            Case "OHARA"
                                Ns = RnCoefOHARA(i, wv)
                            Case "HIKARI"
                                Ns = RnCoefHIKARI(i, wv)
                            Case "SUMITA"
                                Ns = RnCoefSUMITA(i, wv)
                        End Select
                        If Rn(iSearchSurf - 1, mr) < 0.0 Then Ns = -Ns
                        Rn(iSearchSurf, mr) = Ns
                        MIVIRO.Lens.Item(jGnameColumn + 1 + mr, iSearchSurf).Value = LenDot6format(Ns)
                    Next mr
                    MIVIRO.Lens.Visible = True
                    TestName = WorkName(i)
                    FoundMakerCatalog = 1
                    Exit For
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Sellmeier form: n² = 1 + Σ a_k·λ²/(λ² − a_(k+3)) for k = 1..3, and the square root is
    ''' returned. With all six coefficients at zero the result is 1. If λ² equals a4, a5 or a6, the
    ''' division blows up.
    ''' </summary>
    Function RnCoefOHARA(ByRef m As Short, ByRef wv As Double)

        Dim a1, a2, a3, a4, a5, a6 As Double
        Dim Rn As Double = 1.0#

        a1 = OharaCoef(m, 1)
        a2 = OharaCoef(m, 2)
        a3 = OharaCoef(m, 3)
        a4 = OharaCoef(m, 4)
        a5 = OharaCoef(m, 5)
        a6 = OharaCoef(m, 6)

        Rn = 1.0 + (a1 * wv ^ 2) / (wv ^ 2 - a4) + (a2 * wv ^ 2) / (wv ^ 2 - a5) _
             + (a3 * wv ^ 2) / (wv ^ 2 - a6)
        Return Sqrt(Rn)

    End Function

    ''' <summary>
    ''' Same Sellmeier formula as the OHARA function, but it reads SchottCoef.
    ''' </summary>
    Function RnCoefSCHOTT(ByRef m As Short, ByRef wv As Double)

        Dim a1, a2, a3, a4, a5, a6 As Double
        Dim Rn As Double = 1.0#

        a1 = SchottCoef(m, 1)
        a2 = SchottCoef(m, 2)
        a3 = SchottCoef(m, 3)
        a4 = SchottCoef(m, 4)
        a5 = SchottCoef(m, 5)
        a6 = SchottCoef(m, 6)

        Rn = 1.0 + (a1 * wv ^ 2) / (wv ^ 2 - a4) + (a2 * wv ^ 2) / (wv ^ 2 - a5) _
             + (a3 * wv ^ 2) / (wv ^ 2 - a6)
        Return Sqrt(Rn)

    End Function

    ''' <summary>
    ''' Nine-term power series a1 + a2λ² + a3λ⁴ + a4λ⁻² … + a9λ⁻¹² gives n². For example, only a1 =
    ''' 2.25 nonzero gives 1.5. A wavelength of 0 makes the negative powers infinite.
    ''' </summary>
    Function RnCoefHIKARI(ByRef m As Short, ByRef wv As Double)

        Dim a1, a2, a3, a4, a5, a6, a7, a8, a9 As Double
        Dim Rn As Double = 1.0#

        a1 = HikariCoef(m, 1)
        a2 = HikariCoef(m, 2)
        a3 = HikariCoef(m, 3)
        a4 = HikariCoef(m, 4)
        a5 = HikariCoef(m, 5)
        a6 = HikariCoef(m, 6)
        a7 = HikariCoef(m, 7)
        a8 = HikariCoef(m, 8)
        a9 = HikariCoef(m, 9)

        Rn = a1 + a2 * wv ^ 2 + a3 * wv ^ 4 + a4 * wv ^ -2 + a5 * wv ^ -4 _
             + a6 * wv ^ -6 + a7 * wv ^ -8 + a8 * wv ^ -10 + a9 * wv ^ -12
        Return Sqrt(Rn)

    End Function

    ''' <summary>
    ''' Six-term series a1 + a2λ² + a3λ⁻² + a4λ⁻⁴ + a5λ⁻⁶ + a6λ⁻⁸ gives n², and the square root is
    ''' returned.
    ''' </summary>
    Function RnCoefHOYA(ByRef m As Short, ByRef wv As Double)

        Dim a1, a2, a3, a4, a5, a6 As Double
        Dim Rn As Double = 1.0#

        a1 = HoyaCoef(m, 1)
        a2 = HoyaCoef(m, 2)
        a3 = HoyaCoef(m, 3)
        a4 = HoyaCoef(m, 4)
        a5 = HoyaCoef(m, 5)
        a6 = HoyaCoef(m, 6)

        Rn = a1 + a2 * wv ^ 2 + a3 * wv ^ -2 + a4 * wv ^ -4 + a5 * wv ^ -6 _
             + a6 * wv ^ -8
        Return Sqrt(Rn)

    End Function

    ''' <summary>
    ''' Same six-term series as the HOYA function, but it reads SumitaCoef.
    ''' </summary>
    Function RnCoefSUMITA(ByRef m As Short, ByRef wv As Double)

        Dim a1, a2, a3, a4, a5, a6 As Double
        Dim Rn As Double = 1.0#

        a1 = SumitaCoef(m, 1)
        a2 = SumitaCoef(m, 2)
        a3 = SumitaCoef(m, 3)
        a4 = SumitaCoef(m, 4)
        a5 = SumitaCoef(m, 5)
        a6 = SumitaCoef(m, 6)

        Rn = a1 + a2 * wv ^ 2 + a3 * wv ^ -2 + a4 * wv ^ -4 + a5 * wv ^ -6 _
             + a6 * wv ^ -8
        Return Sqrt(Rn)

    End Function

    ''' <summary>
    ''' Mfg is both the file name under the Gcl folder and the selector for the target arrays. Any
    ''' other name still counts rows, but it stores nothing and sets no count.
    ''' </summary>
    Public Sub ReadMfgCatalog(ByRef Mfg As String)
        ' This routine reads the names and coefficients of each glass material.

        Dim s, Line1 As String
        Dim txt As String = ""
        Dim gindex(7) As String
        Dim gCoef(10) As String

        On Error GoTo ErrorHandler
        Dim data1 As String = My.Application.Info.DirectoryPath & "\Gcl\" & Mfg
        ' File number 8 is fixed, so no other open file may use it while this runs.
        FileOpen(8, data1, OpenMode.Input)
        ' The first line is read only to skip it.
        Dim Header As String = LineInput(8)
        Dim count As Short = 0
        Dim ErrMsg As String
        Dim i As Short
        Do Until EOF(8)
            Line1 = LineInput(8)
            ' A blank line ends reading, so any rows after it are ignored.
            If Line1 = "" Then
                Exit Do
            End If
            s = Mid(Line1, 1, 1)
            ' A "$" in the first column marks a line that is skipped without being counted.
            If s = "$" Then GoTo 100
            count += 1
            ' Rows 1 to 250 are stored. The 251st row shows the message, count is set back to 250,
            ' and reading stops.
            If count > 250 Then
                If Language = "ENG" Then
                    ErrMsg = Mfg & "Number of glasses exceed the Max value(250)."
                    ErrMsg += vbCrLf & "Exceeded glasses are ignored."
                Else
                    ErrMsg = Mfg & "硝材カタログの硝材数が上限(250)を超えています。"
                    ErrMsg += vbCrLf & "上限を超えた硝材は無視されます。"
                End If
                MsgBox(ErrMsg, , AppName)
                count -= 1
                Exit Do
            End If

            ' The converted text comes back in s and replaces Line1 before its fields are split.
            Call TabToBlank(Line1, s)
            Line1 = s

            Select Case Mfg
                Case "_SCHOTTforMIVIRO"
                    Call ReadCoefWork("SCHOTT", Line1, txt, gindex, gCoef)
                    SchottName(count) = txt
                    ' Val reads the leading number of each field, so a field that is not numeric
                    ' becomes 0.
                    For i = 1 To 7
                        SchottIndex(count, i) = Val(gindex(i))
                    Next i
                    ' The copy length is NSchottCoef and its kin, while ReadCoefWork fills 6
                    ' entries, or 9 for HIKARI.
                    For i = 1 To NSchottCoef
                        SchottCoef(count, i) = Val(gCoef(i))
                    Next i
                Case "_HOYAforMIVIRO"
                    Call ReadCoefWork("HOYA", Line1, txt, gindex, gCoef)
                    HoyaName(count) = txt
                    For i = 1 To 7
                        HoyaIndex(count, i) = Val(gindex(i))
                    Next i
                    For i = 1 To NHoyaCoef
                        HoyaCoef(count, i) = Val(gCoef(i))
                    Next i
                Case "_OHARAforMIVIRO"
                    Call ReadCoefWork("OHARA", Line1, txt, gindex, gCoef)
                    OharaName(count) = txt
                    For i = 1 To 7
                        OharaIndex(count, i) = Val(gindex(i))
                    Next i
                    For i = 1 To NOharaCoef
                        OharaCoef(count, i) = Val(gCoef(i))
                    Next i
                Case "_HIKARIforMIVIRO"
                    Call ReadCoefWork("HIKARI", Line1, txt, gindex, gCoef)
                    HikariName(count) = txt
                    For i = 1 To 7
                        HikariIndex(count, i) = Val(gindex(i))
                    Next i
                    For i = 1 To NHikariCoef
                        HikariCoef(count, i) = Val(gCoef(i))
                    Next i
                Case "_SUMITAforMIVIRO"
                    Call ReadCoefWork("SUMITA", Line1, txt, gindex, gCoef)
                    SumitaName(count) = txt
                    For i = 1 To 7
                        SumitaIndex(count, i) = Val(gindex(i))
                    Next i
                    For i = 1 To NSumitaCoef
                        SumitaCoef(count, i) = Val(gCoef(i))
                    Next i
            End Select
100:
        Loop

        ' The count is recorded only after a normal end of the loop.
        Select Case Mfg
            Case "_SCHOTTforMIVIRO"
                NbrSchott = count
            Case "_HOYAforMIVIRO"
                NbrHoya = count
            Case "_OHARAforMIVIRO"
                NbrOhara = count
            Case "_HIKARIforMIVIRO"
                NbrHikari = count
            Case "_SUMITAforMIVIRO"
                NbrSumita = count
        End Select
        '
        FileClose(8)
        Exit Sub

' Error 53 is file not found and 76 is path not found. On any error the count is left unchanged,
' even if some rows were already overwritten.
ErrorHandler:
        FileClose(8)
        If Err.Number = 53 Then
            If Language = "ENG" Then
                MsgBox("File not found(ReadMfgCatalog)", , AppName)
            Else
                MsgBox("ファイルが見つかりません。(ReadMfgCatalog)", , AppName)
            End If
        ElseIf Err.Number = 76 Then
            If Language = "ENG" Then
                MsgBox("Path not found(ReadMfgCatalog)", , AppName)
            Else
                MsgBox("パスが見つかりません。(ReadMfgCatalog)", , AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("File Error " & Err.Description & "(ReadMfgCatalog)", , AppName)
            Else
                MsgBox("ファイルエラー " & Err.Description & "(ReadMfgCatalog)", , AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' gCoef is passed ByVal, but an array is a reference type, so writes to its elements still
    ''' reach the caller's array.
    ''' </summary>
    Public Sub ReadCoefWork(ByRef Mfg As String, ByRef Line1 As String,
      ByRef gName As String, ByRef gindex() As String, ByVal gCoef() As String)
        ' This routine reads each line and determines the glass name, index data,
        ' and coefficient data.

        Dim s As String
        Dim i, ncoef As Short

        ' The nextString calls below read fields from this line in order. Their sequence fixes the
        ' layout: name, seven index values, skipped fields, then coefficients.
        s_pointer = 0
        ' glass name
        nextString(Line1, gName)
        'index
        Call nextString(Line1, gindex(1))
        Call nextString(Line1, gindex(2))
        Call nextString(Line1, gindex(3))
        Call nextString(Line1, gindex(4))
        Call nextString(Line1, gindex(5))
        Call nextString(Line1, gindex(6))
        Call nextString(Line1, gindex(7))
        ' coefficients
        Select Case Mfg
            Case "SCHOTT"
                ncoef = 7
            Case "HOYA"
                ncoef = 8
            Case "OHARA"
                ncoef = 9
            Case "HIKARI"
                ncoef = 9
            Case "SUMITA"
                ncoef = 6
        End Select
        ' Skips ncoef+2 fields: 9 for SCHOTT, 10 for HOYA, 11 for OHARA and HIKARI, 8 for SUMITA.
        ' Any other maker leaves ncoef at 0 and skips 2.
        For i = 1 To ncoef + 2
            Call nextString(Line1, s)
        Next
        ' Nine coefficients for HIKARI and six for the others, matching the a1..a9 and a1..a6 read
        ' by the RnCoef functions.
        Dim maxCoef As Short = 9
        If Mfg <> "HIKARI" Then maxCoef = 6
        For i = 1 To maxCoef
            Call nextString(Line1, gCoef(i))
        Next i
    End Sub
End Module
