' Builds text tables for the Rout form from the analysis results in ComAnalysis and the lens data
' in DEFINI, each into the ByRef string Moji, which is reset first. Every routine picks English or
' Japanese headers by testing ComAnalysis.Language = "ENG" and formats values through
' DEFINI.Conv166New, DEFINI.LenDot6format or fixed VB6 formats. ParaRayClip0 summarises
' first-order system values in tab-separated blocks, and ParaRayClip1 lists per-surface paraxial
' ray data in fixed columns. The two Seidel routines list third-order coefficients per surface
' with a closing total row. Only Seidel3Clip writes to the clipboard itself, then shows a
' confirmation and calls Seidel3Out.
#Region "Imports"
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Math
Imports MIVIRO.Constants
Imports MIVIRO.Structures
#End Region

Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

#Region "Clipboard Rotine "
    ''' <summary>
    ''' Produces five blocks separated by blank lines: optical parameters, lengths and
    ''' magnification, stop and pupils, aperture values and field values. Each block is a
    ''' tab-separated header row followed by a value row in the same column order.
    ''' </summary>
    Private Sub ParaRayClip0(ByRef Moji As String)
        Dim Temp As String = ""

        ' Any run-time error jumps to Error5, which leaves Moji holding whatever was built up to
        ' that point.
        On Error GoTo Error5

        Cursor.Current = Cursors.WaitCursor
        Dim FNm As String
        Moji = ""

        'Optical Parameter
        If ComAnalysis.Language = "ENG" Then
            Moji &= "          E.F.L."
            Moji &= ControlChars.Tab & "        Front PP"
            Moji &= ControlChars.Tab & "         Back PP"
            Moji &= ControlChars.Tab & "     Object Dist"
            Moji &= ControlChars.Tab & "      Image Dist" & vbCrLf
        Else
            Moji &= "        焦点距離"
            Moji &= ControlChars.Tab & "        前側主点"
            Moji &= ControlChars.Tab & "        後側主点"
            Moji &= ControlChars.Tab & "        物点距離"
            Moji &= ControlChars.Tab & "        像点距離" & vbCrLf
        End If
        ' Conv166New writes the formatted text of each value into Temp, which is then appended, so
        ' Temp must be consumed before the next call.
        DEFINI.Conv166New(Temp, ComAnalysis.SysEFL)
        Moji &= Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SysFnp)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SysSnp)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SysObj)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SysBack)
        Moji &= ControlChars.Tab & Temp
        'Magnification
        Moji &= vbCrLf & vbCrLf
        If ComAnalysis.Language = "ENG" Then
            Moji &= "    O-I Distance"
            Moji &= ControlChars.Tab & "  OverAll Length"
            Moji &= ControlChars.Tab & "   Srf1 to Image"
            Moji &= ControlChars.Tab & "   Magnification" & vbCrLf
        Else
            Moji &= "      物像間距離"
            Moji &= ControlChars.Tab & "          全  厚"
            Moji &= ControlChars.Tab & "          全  長"
            Moji &= ControlChars.Tab & "          横倍率" & vbCrLf
        End If

        ' Sums the thicknesses Th(1) through Th(Msurf-2), leaving out Th(0) and the last gap. With
        ' Msurf = 5 that is Th(1)+Th(2)+Th(3). With Msurf below 3 the loop does not run and ogl
        ' stays 0.
        Dim ogl As Double = 0.0#
        For X As Short = 1 To DEFINI.Msurf - 2
            ogl += DEFINI.Th(X)
        Next
        ' Object-to-image distance. For example, SysObj 100, ogl 20 and SysBack 50 give 170, and
        ' the third column then shows ogl + SysBack = 70.
        Dim sl As Double = ComAnalysis.SysObj + ogl + ComAnalysis.SysBack

        DEFINI.Conv166New(Temp, sl)
        Moji &= Temp
        DEFINI.Conv166New(Temp, ogl)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ogl + ComAnalysis.SysBack)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SysMag)
        Moji &= ControlChars.Tab & Temp & vbCrLf & vbCrLf

        If ComAnalysis.Language = "ENG" Then
            Moji &= "       ASTOP Srf"
            Moji &= ControlChars.Tab & "        Ent Pupil"
            Moji &= ControlChars.Tab & "       Exit Pupil"
            ' With ASTOP = 0 a single blank cell replaces the two pupil-radius headers. The value
            ' row below makes the same choice, so header and value columns stay matched.
            If ComAnalysis.ASTOP = 0 Then
                Moji &= ControlChars.Tab & " "
            ElseIf ComAnalysis.ASTOP <> 0 Then
                Moji &= ControlChars.Tab & "      EntP Radius"
                Moji &= ControlChars.Tab & "      ExtP Radius"
            End If
            Moji &= vbCrLf
            If ComAnalysis.ASTOP = 0 Then
                ' The "@" placeholders right-align the text with leading spaces. "0(N/A）" is
                ' padded to 11 characters, while a nonzero stop number such as 3 is padded to 16
                ' characters, the width of the other columns.
                Temp = VB6.Format(ComAnalysis.ASTOP, "####0") & "(N/A）"
                Temp = VB6.Format(Temp, "@@@@@@@@@@@")
            Else
                Temp = VB6.Format(ComAnalysis.ASTOP, "###0")
                Temp = VB6.Format(Temp, "@@@@@@@@@@@@@@@@")
            End If
            Moji &= Temp
        Else
            Moji &= "        絞り指定"
            Moji &= ControlChars.Tab & "      入射瞳位置"
            Moji &= ControlChars.Tab & "      射出瞳位置"
            If ComAnalysis.ASTOP = 0 Then
                Moji &= ControlChars.Tab & " "
            ElseIf ComAnalysis.ASTOP <> 0 Then
                Moji &= ControlChars.Tab & "      入射瞳半径"
                Moji &= ControlChars.Tab & "      射出瞳半径"
            End If
            Moji &= vbCrLf
            If ComAnalysis.ASTOP = 0 Then
                Temp = VB6.Format(ComAnalysis.ASTOP, "####0") & "(指定なし）"
                Temp = VB6.Format(Temp, "@@@@@@@@@@@")
            Else
                Temp = VB6.Format(ComAnalysis.ASTOP, "###0")
                Temp = VB6.Format(Temp, "@@@@@@@@@@@@@@@@")
            End If
            Moji &= Temp
        End If

        DEFINI.Conv166New(Temp, ComAnalysis.EntPupil)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.ExtPupil)
        Moji &= ControlChars.Tab & Temp

        If ComAnalysis.ASTOP = 0 Then
            Moji &= ControlChars.Tab & " "
        ElseIf (ComAnalysis.ASTOP <> 0) Then
            ' The entrance pupil radius is shown as the absolute value of SAY0, whereas SysExr is
            ' printed with its sign.
            DEFINI.Conv166New(Temp, Math.Abs(ComAnalysis.SAY0))
            Moji &= ControlChars.Tab & Temp
            DEFINI.Conv166New(Temp, ComAnalysis.SysExr)
            Moji &= ControlChars.Tab & Temp
        End If

        Moji &= vbCrLf & vbCrLf

        If ComAnalysis.Language = "ENG" Then
            ' An asterisk marks the column that SysApertureSpec (1 to 4) names as the specified
            ' aperture value. Any other value of SysApertureSpec marks none. The star takes the
            ' place of a leading space, so each header keeps its width.
            If ComAnalysis.SysApertureSpec = 1 Then
                Moji &= "   *Ent Beam Rad"
            Else
                Moji &= "    Ent Beam Rad"
            End If
            If ComAnalysis.SysApertureSpec = 2 Then
                Moji &= ControlChars.Tab & "      *Object NA"
            Else
                Moji &= ControlChars.Tab & "       Object NA"
            End If
            If ComAnalysis.SysApertureSpec = 3 Then
                Moji &= ControlChars.Tab & "       *Image NA"
            Else
                Moji &= ControlChars.Tab & "        Image NA"
            End If
            If ComAnalysis.SysApertureSpec = 4 Then
                Moji &= ControlChars.Tab & "  *Working F-Nbr"
            Else
                Moji &= ControlChars.Tab & "   Working F-Nbr"
            End If
        Else
            If ComAnalysis.SysApertureSpec = 1 Then
                Moji &= "   *入射光束半径"
            Else
                Moji &= "    入射光束半径"
            End If
            If ComAnalysis.SysApertureSpec = 2 Then
                Moji &= ControlChars.Tab & "       *物体側NA"
            Else
                Moji &= ControlChars.Tab & "        物体側NA"
            End If
            If ComAnalysis.SysApertureSpec = 3 Then
                Moji &= ControlChars.Tab & "         *像側NA"
            Else
                Moji &= ControlChars.Tab & "          像側NA"
            End If
            If ComAnalysis.SysApertureSpec = 4 Then
                Moji &= ControlChars.Tab & "           *F 値"
            Else
                Moji &= ControlChars.Tab & "            F 値"
            End If
        End If

        Moji &= vbCrLf
        ' Value order SAY1, ObjNA, ImgNA, FNBY matches the four aperture headers above.
        DEFINI.Conv166New(Temp, ComAnalysis.SAY1)
        Moji &= Temp
        DEFINI.Conv166New(Temp, ComAnalysis.ObjNA)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.ImgNA)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.FNBY)
        Moji &= ControlChars.Tab & Temp & vbCrLf & vbCrLf

        If ComAnalysis.Language = "ENG" Then
            ' Same marking scheme for the field: SysFieldSpec 1 to 3 puts the asterisk on angle,
            ' object height or image height. The values below follow in the order FANG, SCY0,
            ' ImgHT.
            If ComAnalysis.SysFieldSpec = 1 Then
                Moji &= " *Semi Field Ang"
            Else
                Moji &= "  Semi Field Ang"
            End If
            If ComAnalysis.SysFieldSpec = 2 Then
                Moji &= ControlChars.Tab & "     *Obj Height"
            Else
                Moji &= ControlChars.Tab & "      Obj Height"
            End If
            If ComAnalysis.SysFieldSpec = 3 Then
                Moji &= ControlChars.Tab & "   *Image Height"
            Else
                Moji &= ControlChars.Tab & "    Image Height"
            End If
        Else
            If ComAnalysis.SysFieldSpec = 1 Then
                Moji &= "     *半画角(度)"
            Else
                Moji &= "      半画角(度)"
            End If
            If ComAnalysis.SysFieldSpec = 2 Then
                Moji &= ControlChars.Tab & "         *物体高"
            Else
                Moji &= ControlChars.Tab & "          物体高"
            End If
            If ComAnalysis.SysFieldSpec = 3 Then
                Moji &= ControlChars.Tab & "     *ガウス像高"
            Else
                Moji &= ControlChars.Tab & "      ガウス像高"
            End If
        End If
        Moji &= vbCrLf
        DEFINI.Conv166New(Temp, ComAnalysis.FANG)
        Moji &= Temp
        DEFINI.Conv166New(Temp, ComAnalysis.SCY0)
        Moji &= ControlChars.Tab & Temp
        DEFINI.Conv166New(Temp, ComAnalysis.ImgHT)
        Moji &= ControlChars.Tab & Temp
        Moji &= vbCrLf
        Exit Sub

' Resets the cursor, closes file number 9 and shows a message in the current language. Error 76 is
' reported as a missing path and every other error as unexpected.
Error5:
        Cursor.Current = Cursors.Default
        FileClose(9)
        If ComAnalysis.Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found.--Rout-ParaRayClip0" & vbCrLf _
                    & FNm, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Error ocurred.--Rout-ParaRayClip0", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-ParaRayClip0" & vbCrLf _
                    & FNm, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-ParaRayClip0", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists one row per surface from 0 to Msurf, giving Msurf + 1 rows. No tabs are used, so the
    ''' 16-character headers line up with the values only as far as Conv166New output matches that
    ''' width.
    ''' </summary>
    Private Sub ParaRayClip1(ByRef Moji As String)
        Dim Temp As String = ""
        Dim FNm As String
        On Error GoTo Error5

        Dim X As Short
        Cursor.Current = Cursors.WaitCursor
        Moji = ""
        ' The table opens with an empty line before the header row.
        Moji &= vbCrLf

        If ComAnalysis.Language = "ENG" Then
            Moji &= "   Srf"
            Moji &= "       Height-PY"
            Moji &= "        Angle-PU"
            Moji &= "      Height-PCY"
            Moji &= "       Angle-PCU"
        Else
            Moji &= "面番号"
            Moji &= "        光線高PY"
            Moji &= "      射出傾角PU"
            Moji &= "       光線高PCY"
            Moji &= "     射出傾角PCU"
        End If
        Moji &= vbCrLf

        For X = 0 To DEFINI.Msurf
            ' "##0" and then "@@@@@@" give a right-aligned six-character surface number, for
            ' example 12 becomes "    12".
            Temp = VB6.Format(X, "##0")
            Temp = VB6.Format(Temp, "@@@@@@")
            Moji &= Temp
            DEFINI.Conv166New(Temp, ComAnalysis.PAY(X))
            Moji &= Temp
            DEFINI.Conv166New(Temp, ComAnalysis.PUY(X))
            Moji &= Temp
            DEFINI.Conv166New(Temp, ComAnalysis.PCY(X))
            Moji &= Temp
            DEFINI.Conv166New(Temp, ComAnalysis.PUCY(X))
            Moji &= Temp & vbCrLf
            'Object Surface
            If Abs(DEFINI.Rn(X, 1)) - 1.0# <= 0.000001 Then
                Moji &= vbCrLf
            End If
        Next X
        Exit Sub

Error5:
        Cursor.Current = Cursors.Default
        FileClose(9)
        If ComAnalysis.Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found.--Rout-ParaRayClip1" & vbCrLf _
                    & FNm, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Error ocurred.--Rout-ParaRayClip1", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-ParaRayClip1" & vbCrLf _
                    & FNm, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-ParaRayClip1", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a fixed-width Seidel table headed by DEFINI.LensHeadder and replaces the clipboard
    ''' contents with it. It then shows a confirmation and calls Seidel3Out after the message box is
    ''' closed.
    ''' </summary>
    Private Sub Seidel3Clip(ByRef Moji As String)

        Dim Temp As String
        Dim X, D As Short
        Dim ObjHt As Double
        Dim FNm As String
        Dim MyFont As New Font("MS 明朝", 10, FontStyle.Regular)

        On Error GoTo Error5
        Cursor.Current = Cursors.WaitCursor
        Moji = "  " & DEFINI.LensHeadder & vbCrLf & vbCrLf

        If ComAnalysis.Language = "ENG" Then
            Moji &= "   ***** Seidel 3rd Order Aberration *****" & vbCrLf
            Moji &= "   No."
            Moji &= "        SA3      "
            Moji &= "       CMA3    "
            Moji &= "       AST3    "
            Moji &= "       PTZ3    "
            Moji &= "       DIS3    " & vbCrLf
        Else
            Moji &= "   ***** 三次収差係数 *****" & vbCrLf
            Moji &= "   No."
            Moji &= "       球面収差  "
            Moji &= "     コマ収差  "
            Moji &= "     非点収差  "
            Moji &= "     像面湾曲  "
            Moji &= "     歪曲収差  " & vbCrLf
        End If

        ' Rows run over surfaces 1 to Msurf. The row at X = Msurf carries a total label instead of
        ' a number, and every label is six characters wide.
        For X = 1 To DEFINI.Msurf
            If X = DEFINI.Msurf Then
                If ComAnalysis.Language = "ENG" Then
                    Temp = " Total"
                Else
                    Temp = "    計"
                End If
            Else
                Temp = VB6.Format(X, "0")
                ' Temp is already a string, so the format part "-0" has no effect and only the
                ' width 6 applies. For example, 7 becomes "     7".
                Temp = String.Format("{0,6:-0}", Temp)
                Temp = RSet(Temp, 6)
            End If
            Moji &= Temp
            For D = 3 To 7
                ' Column indices D = 3 to 7 of Seidel3V map in order to the five header columns
                ' SA3, CMA3, AST3, PTZ3 and DIS3.
                ObjHt = ComAnalysis.Seidel3V(X, D)
                ' Zero prints as "0.000000". Magnitudes of at least 99999.99999 or at most 0.00001
                ' use scientific form, so 0.0000042 gives "4.200E-06" and 0.00001 gives
                ' "1.000E-05". Everything else uses six decimals, so 12.5 gives "12.500000".
                If ObjHt = 0.0 Then
                    Temp = VB6.Format(ObjHt, "0.000000")
                ElseIf ((Abs(ObjHt) >= 99999.99999#) Or (Abs(ObjHt) <= 0.00001)) Then
                    Temp = VB6.Format(ObjHt, "0.000E+00")
                Else
                    Temp = VB6.Format(ObjHt, "0.000000")
                End If
                ' RSet right-aligns the value in 15 characters and keeps only the leftmost 15 if
                ' the text is longer.
                Temp = RSet(Temp, 15)
                'End of Surface
                If ((X = DEFINI.Msurf) And (D = 7)) Then
                    Moji &= Temp & vbCrLf
                ElseIf ((X = DEFINI.Msurf - 1) And (D = 7)) Then
                    Moji &= Temp & vbCrLf
                Else
                    If D = 7 Then
                        Moji &= Temp & vbCrLf
                    Else
                        Moji &= Temp
                    End If
                End If
            Next D
        Next X
        ' The clipboard is cleared before the new text is set. Moji also keeps the text for the
        ' caller.
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(Moji)

        Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            FNm = "Copied to clipboard." & vbCrLf
        Else
            FNm = "クリップボードに表示内容をコピーしました。" & vbCrLf
        End If
        MsgBox(FNm, MsgBoxStyle.OkOnly, DEFINI.AppName)
        Seidel3Out()
        Exit Sub

' On error only the cursor is restored. No message is shown and Seidel3Out is not called.
Error5:
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Tab-separated form of the Seidel table. Each row starts with its surface number under "No."
    ''' and the last row is labelled as the total. There is no error handler, so failures propagate
    ''' to the caller.
    ''' </summary>
    Private Sub Seidel3Out0(ByRef Moji As String)
        Cursor.Current = Cursors.WaitCursor
        Moji = ""
        ' The header is "No." followed by five tab-separated column titles. Each data cell below
        ' is also preceded by a tab, so the columns split cleanly when pasted.
        If ComAnalysis.Language = "ENG" Then
            Moji &= "  No."
            Moji &= ControlChars.Tab & "         SA3   "
            Moji &= ControlChars.Tab & "        CMA3   "
            Moji &= ControlChars.Tab & "        AST3   "
            Moji &= ControlChars.Tab & "        PTZ3   "
            Moji &= ControlChars.Tab & "        DIS3   " & vbCrLf
        Else
            Moji &= "  No."
            Moji &= ControlChars.Tab & "       球面収差"
            Moji &= ControlChars.Tab & "       コマ収差"
            Moji &= ControlChars.Tab & "       非点収差"
            Moji &= ControlChars.Tab & "       像面湾曲"
            Moji &= ControlChars.Tab & "       歪曲収差" & vbCrLf
        End If

        Dim X, D As Short
        Dim Ht As Double
        Dim Temp As String
        For X = 1 To DEFINI.Msurf
            If X = DEFINI.Msurf Then
                If ComAnalysis.Language = "ENG" Then
                    Temp = " TTL"
                Else
                    Temp = "  計"
                End If
            Else
                ' Surface numbers are right-aligned in four characters, the same width as the "
                ' TTL" and "  計" labels.
                Temp = X.ToString("0")
                Temp = RSet(Temp, 4)
            End If
            Moji &= Temp

            For D = 3 To 7
                Ht = ComAnalysis.Seidel3V(X, D)
                ' LenDot6format chooses the number format. RSet then pads to 15 characters, so
                ' each cell has both a tab separator and a fixed width.
                Temp = DEFINI.LenDot6format(Ht)
                Temp = RSet(Temp, 15)
                ' As in Seidel3Clip, every branch ends the row at D = 7 and appends with a leading
                ' tab otherwise.
                If ((X = DEFINI.Msurf) And (D = 7)) Then
                    Moji &= ControlChars.Tab & Temp & vbCrLf
                ElseIf ((X = DEFINI.Msurf - 1) And (D = 7)) Then
                    Moji &= ControlChars.Tab & Temp & vbCrLf
                Else
                    If D = 7 Then
                        Moji &= ControlChars.Tab & Temp & vbCrLf
                    Else
                        Moji &= ControlChars.Tab & Temp
                    End If
                End If
            Next D
        Next X
    End Sub
#End Region
End Class
