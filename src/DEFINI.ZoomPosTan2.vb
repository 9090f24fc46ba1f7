' Searches a two-group zoom layout by splitting the surfaces at BariNbrV into a front group and a
' rear group and checking that each has non-zero power. It then uses the front group's focal
' length and ZtargetV to get new gap and rear thicknesses from SetMag. It applies them to Th for a
' moment and recomputes the whole system. It draws the original and new values side by side on a
' bitmap shown in Tansaku.Kekka, stores the results in DataMemory and ThTemp, and then puts back
' the two changed thicknesses.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module DEFINI

    '-------------------------------------DEFINI.MODから移動分

    '-------------------------------------TH_Storage

    '-------------------------------------TTL 

    Public Sub ZoomPosTan2()
        Dim magTarget As Double
        Dim iSurf As Short
        Dim thAdd, thRear As Double
        Dim magNo As Short
        Dim gC, gA, gB, gD As Double
        Dim nFront As Short
        Dim thSave1, thSave2, frontFocus, prinPoint2, prinPoint1, focalLen, backFocus, lensLen As Double
        Dim sStart, sEnd As Short
        Dim msg As String
        Dim newStr, orgStr As String
        Dim orgObjDist As Double
        Dim sNo As String
        Dim iCopy As Short
        ' The result table is drawn on this fixed 635 by 245 bitmap, with every row starting at x
        ' = 8.
        Dim bmp As New Bitmap(635, 245)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt As New Font("ＭＳ 明朝", 10.0F, FontStyle.Regular)
        Dim textSize As SizeF
        Dim x, y As Single
        Dim lineStr As String = ""

        g.Clear(Color.White)
        lineStr = "探索結果"
        textSize = g.MeasureString(lineStr, fnt)
        ' The measured height of one line is the row pitch, and each drawn row moves y down by
        ' textH.
        Dim textH As Single = textSize.Height

        ' Surfaces 1 to nFront form the front group and nFront+1 to Msurf-1 form the rear group.
        nFront = BariNbrV
        sStart = nFront + 1
        sEnd = Msurf - 1
        ' gC is the power term of the group matrix, and the later focal-length formulas divide by
        ' it, so zero power stops the search here.
        Gauss(sStart, sEnd, gA, gB, gC, gD)
        If gC = 0 Then
            If ComAnalysis.Language = "ENG" Then
                msg = "Power of the rear component is zero."
            Else
                msg = "後群のデータが不適切です（パワーが0）"
                msg = msg & vbCrLf & "2群ズーム探索の対象外です。"
            End If
            MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            ' Focus goes back to the split-surface field so the user can choose another group
            ' boundary.
            My.Forms.Tansaku.Controls("BariNbr").Focus()
        Else
            ' TTL(0) is computed from the unchanged thicknesses and later fills the original
            ' column of the total-thickness row.
            CalcTTL(TTL(0), 1, Msurf - 1)
            GaussA(1, nFront, 1, gA, gB, gC, gD)
            If gC = 0 Then
                If ComAnalysis.Language = "ENG" Then
                    msg = "Power of the front component is zero."
                Else
                    msg = "前群のデータが不適切です（パワーが0）"
                    msg = msg & vbCrLf & "2群ズーム探索の対象外です。"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                My.Forms.Tansaku.Controls("BariNbr").Focus()
            Else
                ' Cardinal points come from the front group matrix; for example gA = 0.9 and gC =
                ' -0.02 give focalLen = -1/gC = 50 and backFocus = -gA/gC = 45.
                prinPoint1 = (gD - 1) / gC
                prinPoint2 = (1 - gA) / gC
                focalLen = -1 / gC
                frontFocus = gD / gC
                backFocus = -gA / gC
                ' The target magnification is ZtargetV measured in front focal lengths; ZtargetV =
                ' 100 with focalLen = 50 gives 2, from which SetMag returns thAdd and thRear.
                magTarget = ZtargetV / focalLen
                SetMag(magTarget, nFront, Msurf - 1, thAdd, thRear, magNo)
                ' Th is changed only for this calculation, so both thicknesses are saved here and
                ' put back at the end, and the object distance is kept for the original column.
                thSave1 = Th(nFront)
                thSave2 = Th(Msurf - 1)
                orgObjDist = Th(0)
                ' The gap after the front group becomes its back focus plus the offset from
                ' SetMag, and the last gap becomes the rear distance from SetMag.
                Th(nFront) = Th(nFront) + backFocus + thAdd
                Th(Msurf - 1) = thRear
                ' The full system is recomputed with the trial thicknesses, and these values
                ' replace the front-group ones for display.
                GaussA(1, Msurf - 1, 1, gA, gB, gC, gD)
                prinPoint1 = (gD - 1) / gC
                prinPoint2 = (1 - gA) / gC
                focalLen = -1 / gC
                frontFocus = gD / gC
                backFocus = -gA / gC
                ' Total thickness sums Th(1) to Th(Msurf-2), leaving out the object distance and
                ' the final gap, which is reported as image distance.
                lensLen = 0
                For iSurf = 1 To Msurf - 2
                    lensLen = lensLen + Th(iSurf)
                Next iSurf

                x = 8
                y = 8 + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "             (Original Data)   Fixed Data"
                Else
                    lineStr = "             (     原データ)  探 索 結 果"
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                ' Only the new Th(0) is tested, and when it is 0 or at least 1e8 both columns show
                ' infinity.
                If Th(0) = 0 Or Th(0) >= 100000000.0 Then
                    If ComAnalysis.Language = "ENG" Then
                        newStr = "     Infinite"
                        orgStr = "     Infinite"
                    Else
                        newStr = "       無限遠"
                        orgStr = "       無限遠"
                    End If
                Else
                    ' Each value is formatted to five decimals and then right-aligned in a
                    ' 13-character field, so the columns line up by padding.
                    newStr = VB6.Format(Th(0), "0.00000")
                    newStr = VB6.Format(newStr, "@@@@@@@@@@@@@")
                    orgStr = VB6.Format(orgObjDist, "0.00000")
                    orgStr = VB6.Format(orgStr, "@@@@@@@@@@@@@")
                End If
                x = 8
                y = y + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "  Obj Dist:  (" & orgStr & ")" & newStr
                Else
                    lineStr = "  物点距離:  (" & orgStr & ")" & newStr
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                ' The surface number is right-aligned in two characters.
                sNo = VB6.Format(nFront, "0")
                sNo = VB6.Format(sNo, "@@")
                newStr = VB6.Format(Th(nFront), "0.00000")
                newStr = VB6.Format(newStr, "@@@@@@@@@@@@@")
                orgStr = VB6.Format(thSave1, "0.00000")
                orgStr = VB6.Format(orgStr, "@@@@@@@@@@@@@")
                x = 8
                y = y + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "  Th(" & sNo & ")  :  (" & orgStr & ")" & newStr
                Else
                    lineStr = "    第" & sNo & "面:  (" & orgStr & ")" & newStr
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                newStr = VB6.Format(lensLen, "0.00000")
                newStr = VB6.Format(newStr, "@@@@@@@@@@@@@")
                orgStr = VB6.Format(TTL(0), "0.00000")
                orgStr = VB6.Format(orgStr, "@@@@@@@@@@@@@")
                x = 8
                y = y + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "  Total Th:  (" & orgStr & ")" & newStr
                Else
                    lineStr = "    全  厚:  (" & orgStr & ")" & newStr
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                sNo = VB6.Format(Msurf - 1, "0")
                sNo = VB6.Format(sNo, "@@")
                newStr = VB6.Format(backFocus, "0.00000")
                newStr = VB6.Format(newStr, "@@@@@@@@@@@@@")
                ' The original column uses the stored BF(0), while the new column uses the
                ' recomputed back focus.
                orgStr = VB6.Format(BF(0), "0.00000")
                orgStr = VB6.Format(orgStr, "@@@@@@@@@@@@@")
                x = 8
                y = y + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "Image Dist:  (" & orgStr & ")" & newStr
                Else
                    lineStr = "  像点距離:  (" & orgStr & ")" & newStr
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                newStr = VB6.Format(focalLen, "0.00000")
                newStr = VB6.Format(newStr, "@@@@@@@@@@@@@")
                orgStr = VB6.Format(Efl(0), "0.00000")
                orgStr = VB6.Format(orgStr, "@@@@@@@@@@@@@")
                x = 8
                y = y + textH
                If ComAnalysis.Language = "ENG" Then
                    lineStr = "    E.F.L.:  (" & orgStr & ")" & newStr
                Else
                    lineStr = "  焦点距離:  (" & orgStr & ")" & newStr
                End If
                g.DrawString(lineStr, fnt, Brushes.Black, x, y)

                ' Row 0, slots 1 to 6 of DataMemory receive the new results, and ThTemp gets the
                ' full trial thickness set before Th is restored.
                DataMemory(0, 1) = Th(0)
                DataMemory(0, 2) = nFront
                DataMemory(0, 3) = Th(nFront)
                DataMemory(0, 4) = lensLen
                DataMemory(0, 5) = backFocus
                DataMemory(0, 6) = focalLen
                For iCopy = 0 To Msurf
                    ThTemp(iCopy) = Th(iCopy)
                Next iCopy
                ' Only the two thicknesses changed above are put back.
                Th(nFront) = thSave1
                Th(Msurf - 1) = thSave2
                My.Forms.Tansaku.Kekka.Image = bmp
            End If
        End If
        ' The bitmap is not disposed because it stays as the image of Kekka.
        fnt.Dispose()
        g.Dispose()
    End Sub

End Module
