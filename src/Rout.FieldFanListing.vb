' Builds a fixed-width text table of ray fan trace results for one field and appends it to the
' caller's text. It first scans the Y and X fans of every wavelength for rays that FanYimgDirChk
' or FanXimgDirChk flags, and adds a single note if any are found. Then, for each wavelength, it
' writes a Y-fan block and an X-fan block, each with a header and one row per ray. A row holds
' either the message for the ray's trace error code or its DY/DX/DYA/DXA values, plus LAY/LAX when
' both DEFINI.RayObjYV and RayObjXV are zero. Text is English when ComAnalysis.Language is "ENG"
' and Japanese otherwise, and DevelopMode 1 adds extra columns.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Rout
    Inherits System.Windows.Forms.Form
#Region "iFan標準処理"
    ''' <summary>
    ''' iFanField selects the field slice of every ComAnalysis fan array read here. Moji is extended
    ''' in place, never cleared, so the caller's existing text stays in front of this report. Both
    ''' parameters are Object under Option Strict Off, so the indexing and the &amp; concatenation
    ''' are late-bound.
    ''' </summary>
    Private Sub iFanClip(ByRef iFanField As Object, ByRef Moji As Object)

        Dim tt3rd As String
        Dim tt1rd As Double
        Dim ttdot As Short
        Dim ttwave As Short

        Dim i As Short
        Dim j As Short
        Dim m As Short

        Dim ttlin As String

        ' Acts as a found flag for the pre-scan: it is 0 when no ray is flagged and 1 as soon as
        ' one is.
        Dim FanSckCnt As Integer '光線束あり計算スタートカウント

        ttlin = ""

        FanSckCnt = 0

        ' Pre-scan over every wavelength and both fans, so the note prints once above all tables
        ' rather than once per wavelength. The Y fan is checked before the X fan.
        For ttwave = 1 To DEFINI.Nwave
            For i = 1 To ComAnalysis.RayYNbrV
                If ComAnalysis.FanYimgDirChk(iFanField, ttwave, i) > 0 Then
                    FanSckCnt = 1
                    ' GoTo leaves both nested loops at once. The first flagged ray is enough, so
                    ' nothing is gained by checking the rest.
                    GoTo OUTFANSCK
                End If
            Next i
            For i = 1 To ComAnalysis.RayXNbrV
                If ComAnalysis.FanXimgDirChk(iFanField, ttwave, i) > 0 Then
                    FanSckCnt = 1
                    GoTo OUTFANSCK
                End If
            Next i
        Next ttwave
OUTFANSCK:
        ' The note explains the '-' prefix that the row loops later put on flagged ray numbers,
        ' which is why it has to come before the tables.
        If FanSckCnt <> 0 Then
            If ComAnalysis.Language = "ENG" Then
                Moji = Moji & "(!Note!）Ray with '-' intersects the image surface in oposite direction." & vbNewLine
            Else
                Moji = Moji & "(!注意!) マイナス符号のNo.の光線は像面に裏側から入射します" & vbNewLine
            End If
            FanSckCnt = 0
        End If


        ' Each wavelength gets its own pair of blocks, Y fan first and then X fan, under a
        ' wavelength number banner.
        For ttwave = 1 To DEFINI.Nwave

            ' The English and Japanese branches write the same columns in the same order and
            ' differ only in their labels.
            If ComAnalysis.Language = "ENG" Then

                Moji = Moji & vbNewLine
                Moji = Moji & "  --- Wavelength No." & ttwave & " --- " & vbNewLine & vbNewLine
                Moji = Moji & " ***** Y-FAN *****" & vbNewLine
                ' Each header label is padded to the width of the row field below it: "   No." is
                ' 6 characters to match the "@@@@@@" ray number, and the data labels are 16 to
                ' match "@@@@@@@@@@@@@@@@".
                Moji = Moji & "   No."
                Moji = Moji & "       Frac Ap Y" 'その他の開口の形
                ' The Aperture Y/X labels match the YFanYref/YFanXref values that the rows print
                ' only in DevelopMode 1. The header and row conditions must stay in step, or the
                ' columns will shift.
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "      Aperture Y"
                    Moji = Moji & "      Aperture X"
                End If
                Moji = Moji & "         DY     " '開口座標Y
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DX     " '開口座標X
                End If
                Moji = Moji & "        DYA(deg)" 'x-tanU    
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "        DXA(deg)" 'x-tanU    
                End If


                ' The LAY heading and the LAY value in each row share this same test on the object
                ' coordinates, so the column shows only when both are exactly zero.
                If DEFINI.RayObjYV = 0# And DEFINI.RayObjXV = 0# Then
                    Moji = Moji & "         LAY     " '収差
                End If

            Else

                Moji = Moji & vbNewLine
                Moji = Moji & "  --- 第" & ttwave & "波長 --- " & vbNewLine & vbNewLine
                Moji = Moji & " ***** Y-光線束 *****" & vbNewLine
                Moji = Moji & "   No."
                Moji = Moji & "       開口比率Y"
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "       Y開口座標"
                    Moji = Moji & "       X開口座標"
                End If
                Moji = Moji & "         DY     " '開口座標Y
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DX     " '開口座標X
                End If
                Moji = Moji & "         DYA(度)" 'x-tanU
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DXA(度)" 'x-tanU    
                End If


                If DEFINI.RayObjYV = 0# And DEFINI.RayObjXV = 0# Then
                    Moji = Moji & "         LAY     " '収差
                End If

            End If

            ' Ends the header line. Each ray row below also ends with its own newline, whether it
            ' holds data or an error message.
            Moji = Moji & vbNewLine

            ' One row per Y-fan ray, from 1 to RayYNbrV, which is the same count the pre-scan
            ' used.
            For j = 1 To ComAnalysis.RayYNbrV

                ' Builds the row label: for example, j = 3 that is flagged becomes "-3", and
                ' "@@@@@@" right-aligns it to "    -3", keeping the column 6 wide.
                tt3rd = VB6.Format(j, "####0")
                If ComAnalysis.FanYimgDirChk(iFanField, ttwave, j) > 0 Then
                    tt3rd = "-" & tt3rd
                End If
                tt3rd = VB6.Format(tt3rd, "@@@@@@")
                Moji = Moji & tt3rd

                ' YFanYreL is indexed by ray only, not by field or wavelength, so the same
                ' fractional-aperture value appears in this column for every wavelength.
                tt1rd = ComAnalysis.YFanYreL(j)
                ' Number format used for every value column. Zero is checked first because it
                ' would otherwise fall into the <= 0.0001 test and print in exponent form. For
                ' example, 0.25 gives "0.250000", 12345.6 gives "1.235E+04", and 0.00005 gives
                ' "5.000E-05".
                If tt1rd = 0 Then
                    tt3rd = VB6.Format(tt1rd, "0.000000")
                ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                    tt3rd = VB6.Format(tt1rd, "0.000E+00")
                Else
                    tt3rd = VB6.Format(tt1rd, "0.000000")
                End If
                ' "@@@@@@@@@@@@@@@@" right-aligns the formatted number in a 16-character field,
                ' padding on the left with spaces.
                tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                Moji = Moji & tt3rd

                ' The DevelopMode-only aperture coordinate columns come before the error check, so
                ' they print even for rays that failed the trace.
                If ComAnalysis.DevelopMode = 1 Then
                    tt1rd = ComAnalysis.YFanYref(j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd

                    tt1rd = ComAnalysis.YFanXref(j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd

                End If

                ' A non-zero error code replaces every remaining column in the row with a single
                ' message. Zero means the row carries traced values.
                m = ComAnalysis.FanYErCode(iFanField, ttwave, j)


                ' The codes handled are 1, 2, 4, 6, 7, 10, 11, 12 and 13. Most messages cite the
                ' surface number from FanYErSurf, but the English text for code 10 and both texts
                ' for codes 11–13 do not.
                If m <> 0 Then
                    If ComAnalysis.Language = "ENG" Then

                        If m = 1 Then ttlin = " Ray does not intersect the surface " & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "."
                        If m = 2 Then
                            ttlin = " Not found the intersection with asphric surface " & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 4 Then
                            ttlin = " Total Reflection ocurred at refractive surface " & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 6 Then
                            ttlin = " Ray intersects out of the clear aperture at surface " & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 7 Then
                            ttlin = " Ray intersects into the obstruction area at surface " & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 10 Then
                            ttlin = " Chief Ray not found. "
                        End If
                        If m = 11 Then ttlin = " Ray intersects out of the clear aperture at STOP surface."
                        If m = 12 Then
                            ttlin = " Ray intersects out of the clear aperture at the 1st surface."
                        End If
                        If m = 13 Then
                            ttlin = " Not found The ray which intersects the indicated coordinate."
                        End If

                    Else

                        ' Japanese messages put the surface number inside the "第…面" wording
                        ' instead of at the end. The English text for code 10 leaves out the
                        ' surface number that the Japanese text includes.
                        If m = 1 Then ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で光線が面と交わりません"
                        If m = 2 Then
                            ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で非球面との交点が見つかりません"
                        End If
                        If m = 4 Then
                            ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で屈折面で全反射しました"
                        End If
                        If m = 6 Then
                            ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で有効径の外に入射しました"
                        End If
                        If m = 7 Then
                            ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で遮蔽の中に入射しました"
                        End If
                        If m = 10 Then
                            ttlin = " 第" & ComAnalysis.FanYErSurf(iFanField, ttwave, j) & "面で入射光のテレセントリック指定時、有効径考慮した開口中心光線が見つかりません"
                        End If
                        If m = 11 Then ttlin = " 絞り面の有効径外に入射します"
                        If m = 12 Then ttlin = " 第1面で有効径の外に入射しました"
                        If m = 13 Then
                            ttlin = " 指定の座標に入射する光線は見つかりません"
                        End If
                    End If
                    ' The message goes straight after the ray number and aperture columns, so
                    ' failed rows are shorter than traced rows and do not line up with the DY
                    ' column.
                    Moji = Moji & ttlin & vbNewLine

                Else
                    ' Traced-row values are indexed by field, wavelength and ray. In the Y fan, DY
                    ' and DYA always print, while DX and DXA print only in DevelopMode 1.
                    tt1rd = ComAnalysis.YFanDY(iFanField, ttwave, j)

                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd

                    If ComAnalysis.DevelopMode = 1 Then
                        tt1rd = ComAnalysis.YFanDX(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        Moji = Moji & tt3rd
                    End If

                    ' DYA goes in the angle column, which the header labels in degrees.
                    tt1rd = ComAnalysis.YFanDYA(iFanField, ttwave, j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd
                    If ComAnalysis.DevelopMode = 1 Then
                        tt1rd = ComAnalysis.YFanDXA(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        If DEFINI.RayObjYV <> 0 Then
                            Moji = Moji & tt3rd
                        End If
                        If DEFINI.RayObjYV = 0 Then
                            Moji = Moji & tt3rd
                        End If
                    End If
                    ' Same zero-object test as the LAY header, so this value lines up with its
                    ' column only while the two tests stay identical.
                    If DEFINI.RayObjYV = 0 And DEFINI.RayObjXV = 0 Then
                        tt1rd = ComAnalysis.YFanLAY(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        Moji = Moji & tt3rd
                    End If
                    ' Ends the traced row. Error rows get their newline from the message branch
                    ' instead.
                    Moji = Moji & vbNewLine

                End If

            Next j

            ' A blank line separates the Y-fan block from the X-fan block of the same wavelength.
            Moji = Moji & vbNewLine

            ' The X-fan header mirrors the Y fan with the roles swapped: DX and DXA are always
            ' present, and DY and DYA are DevelopMode-only. Apart from the No. and aperture
            ' columns, the X-fan columns run in the order DY, DX, DYA, DXA, just like the Y fan.
            If ComAnalysis.Language = "ENG" Then

                Moji = Moji & " ***** X-FAN *****" & vbNewLine
                Moji = Moji & "   No."
                Moji = Moji & "       Frac Ap X" 'その他の開口の形
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "      Aperture Y"
                    Moji = Moji & "      Aperture X"
                End If
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DY     " '開口座標Y
                End If
                Moji = Moji & "         DX     " '開口座標X
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "        DYA(deg)" 'x-tanU    
                End If
                Moji = Moji & "        DXA(deg)" 'x-tanU    

                ' LAX appears under the same zero-object condition as LAY in the Y block.
                If DEFINI.RayObjYV = 0# And DEFINI.RayObjXV = 0# Then
                    Moji = Moji & "         LAX     " '収差
                End If
            Else
                Moji = Moji & " ***** X-光線束 *****" & vbNewLine
                Moji = Moji & "   No."
                Moji = Moji & "       開口比率X" 'その他の開口の形
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "       Y開口座標"
                    Moji = Moji & "       X開口座標"
                End If
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DY     " '開口座標Y
                End If
                Moji = Moji & "         DX     " '開口座標X
                If ComAnalysis.DevelopMode = 1 Then
                    Moji = Moji & "         DYA(度)" 'x-tanU
                End If
                Moji = Moji & "         DXA(度)" 'x-tanU    

                If DEFINI.RayObjYV = 0# And DEFINI.RayObjXV = 0# Then
                    Moji = Moji & "         LAX     " '収差
                End If
            End If
            Moji = Moji & vbNewLine

            ' The X-fan rows use RayXNbrV, which can differ from the Y-fan count, so the two
            ' blocks can have different lengths.
            For j = 1 To ComAnalysis.RayXNbrV
                ' Same label building as the Y fan, based on FanXimgDirChk, which the pre-scan
                ' also checked.
                tt3rd = VB6.Format(j, "####0")
                If ComAnalysis.FanXimgDirChk(iFanField, ttwave, j) > 0 Then
                    tt3rd = "-" & tt3rd
                End If
                tt3rd = VB6.Format(tt3rd, "@@@@@@")
                Moji = Moji & tt3rd

                ' XFanXreL is indexed by ray only, like YFanYreL, and it goes in the "Frac Ap X"
                ' column.
                tt1rd = ComAnalysis.XFanXreL(j)
                If tt1rd = 0 Then
                    tt3rd = VB6.Format(tt1rd, "0.000000")
                ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                    tt3rd = VB6.Format(tt1rd, "0.000E+00")
                Else
                    tt3rd = VB6.Format(tt1rd, "0.000000")
                End If
                tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                Moji = Moji & tt3rd

                ' The DevelopMode aperture coordinates here come from XFanYref and XFanXref, the
                ' X-fan counterparts of the Y-block values.
                If ComAnalysis.DevelopMode = 1 Then
                    tt1rd = ComAnalysis.XFanYref(j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd

                    tt1rd = ComAnalysis.XFanXref(j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd

                End If

                ' Error handling works as in the Y fan, with surface numbers taken from
                ' FanXErSurf. The English texts differ slightly: code 4 drops "refractive" and
                ' code 10 mentions telecentric input.
                m = ComAnalysis.FanXErCode(iFanField, ttwave, j)
                If m <> 0 Then

                    If ComAnalysis.Language = "ENG" Then

                        If m = 1 Then ttlin = " Ray does not intersect the surface " & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "."
                        If m = 2 Then
                            ttlin = " Not found the intersection with asphric surface " & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 4 Then
                            ttlin = " Total Reflection ocurred at surface " & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 6 Then
                            ttlin = " Ray intersects out of the clear aperture at surface " & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 7 Then
                            ttlin = " Ray intersects into the obstruction area at surface " & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "."
                        End If
                        If m = 10 Then
                            ttlin = " Chief ray not found for the telecentric incident ray. "
                        End If
                        If m = 11 Then ttlin = " Ray intersects out of the clear aperture at STOP surface."
                        If m = 12 Then
                            ttlin = " Ray intersects out of the clear aperture at the 1st surface."
                        End If
                        If m = 13 Then
                            ttlin = " Not found the ray which intersects the indicated coordinate."
                        End If

                    Else

                        ' The Japanese X-fan messages are word-for-word the same as the Y-fan
                        ' ones, so a wording change has to be made in both blocks.
                        If m = 1 Then ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で光線が面と交わりません"
                        If m = 2 Then
                            ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で非球面との交点が見つかりません"
                        End If
                        If m = 4 Then
                            ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で屈折面で全反射しました"
                        End If
                        If m = 6 Then
                            ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で有効径の外に入射しました"
                        End If
                        If m = 7 Then
                            ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で遮蔽の中に入射しました"
                        End If
                        If m = 10 Then
                            ttlin = " 第" & ComAnalysis.FanXErSurf(iFanField, ttwave, j) & "面で入射光のテレセントリック指定時、有効径考慮した開口中心光線が見つかりません"
                        End If
                        If m = 11 Then ttlin = " 絞り面の有効径外に入射します"
                        If m = 12 Then ttlin = " 第1面で有効径の外に入射しました"
                        If m = 13 Then
                            ttlin = " 指定の座標に入射する光線は見つかりません"
                        End If

                    End If

                    ' As in the Y fan, an error message takes the place of all the deviation
                    ' columns for this ray.
                    Moji = Moji & ttlin & vbNewLine

                Else
                    ' DY is printed before DX so that the X-fan columns match the header order DY,
                    ' DX, DYA, DXA.
                    If ComAnalysis.DevelopMode = 1 Then
                        tt1rd = ComAnalysis.XFanDY(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        Moji = Moji & tt3rd
                    End If

                    ' DX is the main X-fan deviation and prints in every mode.
                    tt1rd = ComAnalysis.XFanDX(iFanField, ttwave, j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    Moji = Moji & tt3rd
                    ' DYA is a DevelopMode-only column in the X fan, the reverse of the Y fan.
                    If ComAnalysis.DevelopMode = 1 Then
                        tt1rd = ComAnalysis.XFanDYA(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        Moji = Moji & tt3rd
                    End If
                    ' DXA always goes into the row here, whether or not RayObjYV is zero.
                    tt1rd = ComAnalysis.XFanDXA(iFanField, ttwave, j)
                    If tt1rd = 0 Then
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                        tt3rd = VB6.Format(tt1rd, "0.000E+00")
                    Else
                        tt3rd = VB6.Format(tt1rd, "0.000000")
                    End If
                    tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                    If DEFINI.RayObjYV <> 0 Then
                        Moji = Moji & tt3rd
                    End If
                    If DEFINI.RayObjYV = 0 Then
                        Moji = Moji & tt3rd
                    End If

                    ' Appends LAX under the same zero-object test as the X-fan header, so the
                    ' column and its values appear together.
                    If DEFINI.RayObjYV = 0# And DEFINI.RayObjXV = 0# Then
                        tt1rd = ComAnalysis.XFanLAX(iFanField, ttwave, j)
                        If tt1rd = 0 Then
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        ElseIf Math.Abs(tt1rd) >= 10000 Or Math.Abs(tt1rd) <= 0.0001 Then
                            tt3rd = VB6.Format(tt1rd, "0.000E+00")
                        Else
                            tt3rd = VB6.Format(tt1rd, "0.000000")
                        End If
                        tt3rd = VB6.Format(tt3rd, "@@@@@@@@@@@@@@@@")
                        Moji = Moji & tt3rd
                    End If
                    ' Ends the X-fan row. Once the last wavelength is done, Moji holds the whole
                    ' report and the caller decides where to show it.
                    Moji = Moji & vbNewLine

                End If

            Next j

        Next ttwave

    End Sub
#End Region

End Class
