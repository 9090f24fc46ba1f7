' Formats lens values for display in the MIVIRO form's Lens grid, and builds a plain-text table
' from the rows held in DataMemory. LensDispU and LenDot6format use the same three-way choice
' between zero, a fixed six-decimal form and scientific notation. LensKetaSoroe walks the grid,
' making each target cell current before it calls LensDisp. MemoryClip reads Mokuteki, Gunsu,
' YugenFlag and GrpAnaType twice: once to pick the header titles and again to pick how many
' DataMemory columns each row prints. The two parts must therefore change together.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
    '---------------------------------------------------------------------
    '---------------------------------------------------------------------
#Region "LensDispV(for max 12 digit view)"
    ''' <summary>
    ''' Odd column indexes 1, 3 and 5 are first moved to the even column before them. After that,
    ''' only columns 0, 2, 6 through 5+Nwave and 5+Nwave+1 of the current row get the text.
    ''' Magnitudes of at least 1e5 or below 1e-5 use scientific notation: 123.4567 shows as
    ''' 123.456700, and 0.000001 shows as 1.00000E-06. Zero is tested first because it would
    ''' otherwise fall under the small-magnitude rule.
    ''' </summary>
    Sub LensDispU(ByRef V As Double)
        Dim s As String
        Dim C As Short, R As Integer
        C = My.Forms.MIVIRO.Lens.CurrentCell.ColumnIndex
        R = My.Forms.MIVIRO.Lens.CurrentCell.RowIndex
        If C = 1 Or C = 3 Or C = 5 Then
            C = C - 1
        End If
        If V = 0 Then
            s = VB6.Format(V, "0.000000")
        ElseIf Math.Abs(V) >= 10 ^ 5 Or Math.Abs(V) < 10 ^ -5 Then
            s = VB6.Format(V, "0.00000E+00")
        Else
            s = VB6.Format(V, "####0.000000")
        End If
        If C = 0 Or C = 2 Then
            My.Forms.MIVIRO.Lens(C, R).Value = s
        ElseIf 6 <= C And C <= 5 + Nwave Then
            My.Forms.MIVIRO.Lens(C, R).Value = s
        ElseIf C = 5 + Nwave + 1 Then
            My.Forms.MIVIRO.Lens(C, R).Value = s
        End If
    End Sub
    ''' <summary>
    ''' The VB6 '@' placeholders right-align V in a 16-character field, padding with leading spaces.
    ''' LensDisp is called only when KetaFlag is 1.
    ''' </summary>
    Sub LensDispV(ByRef V As Object)
        My.Forms.MIVIRO.Lens.CurrentCell.Value = VB6.Format(V, "@@@@@@@@@@@@@@@@")
        If KetaFlag = 1 Then LensDisp()
    End Sub
#End Region
#Region "DotForm"
    ''' <summary>
    ''' Uses the same thresholds as LensDispU, but formats through Double.ToString, so the fixed
    ''' form has no padding: 12.5 gives 12.500000 and 123456 gives 1.23456E+05.
    ''' </summary>
    Public Function LenDot6format(ByRef V As Double) As String
        If V = 0 Then
            Return V.ToString("0.000000")
        ElseIf Math.Abs(V) >= 10 ^ 5 Or Math.Abs(V) < 10 ^ -5 Then
            Return V.ToString("0.00000E+00")
        Else
            Return V.ToString("0.000000")
        End If
    End Function
#End Region
    ''' <summary>
    ''' Visits columns 3 through 7 of rows 1 to RowCount-1, making each cell current in turn before
    ''' calling LensDisp; row 0 is skipped. The starting cell is saved first and restored at the
    ''' end, because each assignment to CurrentCell moves the grid's selection.
    ''' </summary>
    Public Sub LensKetaSoroe()
        Dim ci, ri, rn As Short
        Dim Lens As DataGridView = My.Forms.MIVIRO.Lens
        ri = Lens.CurrentCell.RowIndex
        ci = Lens.CurrentCell.ColumnIndex
        rn = Lens.RowCount - 1
        For k As Short = 1 To rn
            Lens.CurrentCell = Lens.Item(3, k) : Call LensDisp()
            Lens.CurrentCell = Lens.Item(4, k) : Call LensDisp()
            For j As Short = 5 To 7
                Lens.CurrentCell = Lens.Item(j, k) : Call LensDisp()
            Next
        Next
        Lens.CurrentCell = Lens.Item(ci, ri)
    End Sub
#Region "30.MemoryClip Sub"
    ''' <summary>
    ''' Moji is ByRef, so the caller receives the built text whatever WindowOutFlag is. The text is
    ''' LensHeadder, then a title line, then one line per row from 1 to MaxDataMemory. Any runtime
    ''' error jumps to L1, which only restores the cursor and leaves Moji holding the text built so
    ''' far.
    ''' </summary>
    Public Sub MemoryClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
        Dim be As String = ""
        Dim V3 As Double
        Dim i, j, jm, km As Short
        Dim s, t, a As String
        On Error GoTo L1
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Moji = LensHeadder & vbCrLf
        '先頭の項目
        Moji = Moji & "   No."
        If Mokuteki = 1 Then be = "     物点距離"
        If Mokuteki = 2 Then be = "       部分系"
        If Mokuteki = 3 Then be = "   物像間距離"
        If Mokuteki = 4 Then be = "   物像間距離"
        If Mokuteki = 11 Then be = "     物点距離"
        Moji = Moji & be
        ' The surface-number title appears only when YugenFlag is 0. With Gunsu 3 or 4 it covers
        ' two or three numbers, matching the combined field built at j = 2 below.
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
            Moji = Moji & "      面番号i"
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
            Moji = Moji & "      面iA,iB"
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
            Moji = Moji & "   面iA,iB,iC"
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
            Moji = Moji & "   面iA,iB,iC"
        End If
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
            be = "        Th(i)"
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
            be = "   　  Th(iA)"
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
            be = " 　　　Th(iA)"
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
            be = "       Th(iA)"
        End If
        If Mokuteki = 2 Then be = "     前側主点"
        If Mokuteki = 3 Then be = "   補正面番号"
        If Mokuteki = 4 Then be = "    動作部i-j"
        Moji = Moji & be
        If Mokuteki = 4 Then Moji = Moji & "       移動量"
        If Mokuteki = 1 And Gunsu = 2 Then
            If YugenFlag = 0 Then be = "         全厚"
            Moji = Moji & be
        Else
            If Mokuteki = 1 And Gunsu = 3 Then be = "       Th(iB)"
            If Mokuteki = 1 And Gunsu = 4 Then be = "       Th(iB)"
            If Mokuteki = 2 Then be = "     後側主点"
            If Mokuteki = 3 Then be = "   元の面間隔"
            If Mokuteki = 4 Then be = "      Th(i-1)"
            If Mokuteki = 11 And Gunsu = 4 Then be = "       Th(iB)"
            Moji = Moji & be
            If Mokuteki = 1 And Gunsu = 4 Then
                Moji = Moji & "       Th(iC)"
            ElseIf Mokuteki = 2 Then
                Moji = Moji & "     前側焦点"
            ElseIf Mokuteki = 3 Then
                Moji = Moji & "   繰り出し量"
            ElseIf Mokuteki = 4 Then
                Moji = Moji & "        Th(j)"
            ElseIf Mokuteki = 11 And Gunsu = 4 Then
                Moji = Moji & "       Th(iC)"
            End If
        End If
        If Mokuteki = 11 And Gunsu = 4 Then
            Moji = Moji & "  第2群移動量"
            Moji = Moji & "  第3群移動量"
        End If
        If Mokuteki = 1 And Gunsu = 3 Then
            If YugenFlag = 0 Then Moji = Moji & "         全厚"
        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If YugenFlag = 0 Then Moji = Moji & "         全厚"
        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            If YugenFlag = 0 Then Moji = Moji & "         全厚"
        End If
        If Mokuteki = 1 Then be = "           Bf"
        If Mokuteki = 2 Then be = "     後側焦点"
        If Mokuteki = 3 Then be = "   新しい間隔"
        If Mokuteki = 11 Then be = "           Bf"
        If Mokuteki <> 4 Then Moji = Moji & be
        If Mokuteki = 3 Or Mokuteki = 4 Then
            be = "     物点距離"
            Moji = Moji & be
            be = "         全厚"
            Moji = Moji & be
            be = "     像点距離"
            Moji = Moji & be
        End If
        be = "       E.F.L."
        ' E.F.L. ends the title line for the YugenFlag-0 Mokuteki 1 layouts with two to four
        ' groups, and for Mokuteki 11. For Mokuteki 2, a nonzero GrpAnaType keeps the line open
        ' for the bracketed titles.
        If Mokuteki = 1 And (Gunsu = 2 Or Gunsu = 3 Or Gunsu = 4) And YugenFlag = 0 Then
            Moji = Moji & be & vbCrLf
        ElseIf Mokuteki = 1 Then
            Moji = Moji & be
        ElseIf Mokuteki = 11 Then
            Moji = Moji & be & vbCrLf
        End If
        If Mokuteki = 2 And GrpAnaType <> 0 Then
            Moji = Moji & be
        ElseIf Mokuteki = 2 And GrpAnaType = 0 Then
            Moji = Moji & be & vbCrLf
        ElseIf Mokuteki = 3 Then
            Moji = Moji & be
        ElseIf Mokuteki = 4 Then
            Moji = Moji & be
        End If
        ' The four empty branches exclude the layouts whose line already ended at E.F.L. As a
        ' result, the magnification title goes only to the remaining Mokuteki 1, 3 and 4 layouts.
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
        ElseIf Mokuteki = 1 Or Mokuteki = 3 Or Mokuteki = 4 Then
            be = "   近軸横倍率"
            Moji = Moji & be & vbCrLf
        End If
        ' The title matching GrpAnaType 1 to 4 gets an asterisk; for example, GrpAnaType 2 gives '
        ' [*物点距離]'.
        If Mokuteki = 2 And GrpAnaType <> 0 Then
            be = "     [横倍率]"
            If GrpAnaType = 1 Then be = "    [*横倍率]"
            Moji = Moji & be
            be = "   [物点距離]"
            If GrpAnaType = 2 Then be = "  [*物点距離]"
            Moji = Moji & be
            be = "   [像点距離]"
            If GrpAnaType = 3 Then be = "  [*像点距離]"
            Moji = Moji & be
            be = "   [物像距離]"
            If GrpAnaType = 4 Then be = "  [*物像距離]"
            Moji = Moji & be & vbCrLf
        End If
        If MaxDataMemory >= 1 Then
            '描画情報のデータ
            For i = 1 To MaxDataMemory
                ' Labels are right-aligned to five characters and then padded to six, matching the
                ' '   No.' title. Mokuteki 11 numbers from 0 because row 1 is the baseline for its
                ' movement fields.
                be = VB6.Format(i, "####0")
                If Mokuteki = 11 Then be = VB6.Format((i - 1), "####0")
                be = VB6.Format(be, "@@@@@")
                Moji = Moji & be.PadLeft(6)
                ' jm is the count of DataMemory columns read per row. The last matching If
                ' replaces the default of 7, and the value must agree with the titles built above.
                jm = 7
                If Mokuteki = 1 And Gunsu = 2 Then jm = 6
                If Mokuteki = 1 And Gunsu = 3 Then jm = 8
                If Mokuteki = 1 And Gunsu = 4 Then jm = 10
                If Mokuteki = 11 And Gunsu = 4 Then jm = 12
                If Mokuteki = 2 And GrpAnaType <> 0 Then jm = 11
                If Mokuteki = 3 Then jm = 10
                If Mokuteki = 4 Then jm = 11
                For j = 1 To jm
                    ' km = 1 marks a column that prints no field of its own, because its value
                    ' already appears inside the combined field at j = 2. For Mokuteki 2, j = 1 is
                    ' likewise folded into j = 2.
                    km = 0
                    If Mokuteki = 1 And Gunsu = 3 And j = 3 Then
                        km = 1
                    ElseIf Mokuteki = 1 And Gunsu = 4 And j = 3 Then
                        km = 1
                    ElseIf Mokuteki = 1 And Gunsu = 4 And j = 4 Then
                        km = 1
                    ElseIf Mokuteki = 2 And j = 1 Then
                        km = 1
                    ElseIf Mokuteki = 4 And j = 3 Then
                        km = 1
                    ElseIf Mokuteki = 11 And Gunsu = 4 And j = 3 Then
                        km = 1
                    ElseIf Mokuteki = 11 And Gunsu = 4 And j = 4 Then
                        km = 1
                    ElseIf Mokuteki = 11 And Gunsu = 4 And j >= 8 Then
                        If j = 8 Then
                            V3 = DataMemory(i, 5) - DataMemory(1, 5)
                        ElseIf j = 9 Then
                            V3 = DataMemory(i, 5) - DataMemory(1, 5)
                            V3 = V3 + DataMemory(i, 6) - DataMemory(1, 6)
                        ElseIf j = 10 Or j = 11 Or j = 12 Then
                            V3 = DataMemory(i, j - 2)
                        End If
                        be = RSet(LenDot6format(V3), 13)
                    Else
                        V3 = DataMemory(i, j)
                        be = LenDot6format(V3)
                        ' Surface numbers print as whole numbers. The Mokuteki 2 and 4 pairs
                        ' appear as a range such as '  1 -  5', with each number right-aligned to
                        ' three characters.
                        If Mokuteki = 1 And Gunsu = 2 And j = 2 Then
                            be = DataMemory(i, j).ToString("0")
                        ElseIf Mokuteki = 1 And Gunsu = 3 And j = 2 Then
                            t = DataMemory(i, j).ToString("0")
                            s = DataMemory(i, j + 1).ToString("0")
                            be = t & " " & s
                        ElseIf Mokuteki = 1 And Gunsu = 4 And j = 2 Then
                            t = DataMemory(i, j).ToString("0")
                            s = DataMemory(i, j + 1).ToString("0")
                            a = DataMemory(i, j + 2).ToString("0")
                            be = t & " " & s & " " & a
                        ElseIf Mokuteki = 2 And j = 2 Then
                            t = RSet(DataMemory(i, 1).ToString("0"), 3)
                            s = RSet(DataMemory(i, 2).ToString("0"), 3)
                            be = t & " " & "-" & s
                        ElseIf Mokuteki = 3 And j = 2 Then
                            be = DataMemory(i, 2).ToString("0")
                        ElseIf Mokuteki = 4 And j = 2 Then
                            t = RSet(DataMemory(i, 2).ToString("0"), 3)
                            s = RSet(DataMemory(i, 3).ToString("0"), 3)
                            be = t & " " & "-" & s
                        ElseIf Mokuteki = 11 And Gunsu = 4 And j = 2 Then
                            t = DataMemory(i, j).ToString("0")
                            s = DataMemory(i, j + 1).ToString("0")
                            a = DataMemory(i, j + 2).ToString("0")
                            be = t & " " & s & " " & a
                        End If
                    End If
                    ' Each printed field is right-aligned to 13 characters, and the field at j =
                    ' jm also ends the line.
                    If km = 0 Then
                        be = RSet(be, 13)
                        If j = jm Then
                            Moji = Moji & be & vbCrLf
                        End If
                        If j < jm Then Moji = Moji & be
                    End If
                Next j
            Next i
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
        ' The cursor is reset before the message box appears. The message language follows
        ' ComAnalysis.Language.
        If WindowOutFlag = 0 Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)
            Windows.Forms.Cursor.Current = Cursors.Default
            If ComAnalysis.Language = "ENG" Then
                s = "Copied to Windows clipboard." & vbCrLf
            Else
                s = "クリップボードに表示内容をコピーしました。" & vbCrLf
            End If
            MsgBox(s, , AppName)
        End If
        Exit Sub
L1:
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region
End Module
