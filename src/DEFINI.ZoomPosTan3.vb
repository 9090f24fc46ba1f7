' Searches for new settings of two spacings so that a zoom system with a fixed object-to-image
' distance reaches a target magnification. The spacings are Th(FcsNbrV) and Th(BariNbrV). It
' splits the surfaces at those two indices and runs Gauss over each span, taking MA–MD as that
' span's matrix. It derives the spacings from those matrices and SetMag, then draws a table of
' original values against found values onto a bitmap for Tansaku.Kekka. Th is changed while the
' search runs and restored before every exit. The found values go to DataMemory and ThTemp.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI

    '物、像間隔一定変倍系のpositive tangentealの探索
    Public Sub ZoomPosTan3()

        Dim MA As Double, MB As Double, MC As Double, MD As Double, WW As Double, W As Double
        Dim CC As Double, c As Double, CY As Double, CX As Double, i As Short, cgDd As Double
        Dim L As Short, BAFcs As Short, tfcs As Short, jj As Short
        Dim tbari As Short, TfcSTD As Double, TbariStd As Double
        Dim hyouji As String, V1 As Double, V2 As Double, TfcSAng As Double
        Dim TbariDATA As Double, TbariAng As Double
        Dim NN As String, FcsTotal As String
        Dim Phis As String
        Dim ANGH As Short
        Dim TfcsMax As Short
        Dim ThPower As Double, ZoomBari1 As Double

        Dim Bc As Double, Mp As Double, Ts As Double, Tf As Double, Bf As Double
        Dim NP As Double, Bi As Double, Ip As Double, Bp As Double
        Dim Bwb As Object, Aoa As Double, SBnr As Double, Cgd As Double

        ' The 635×245 canvas, font and brush are freed through ReleaseTan3 on every exit path, so
        ' any new early exit must call it too.
        Dim bmpTan3 As New Bitmap(635, 245)
        Dim grTan3 As Graphics
        grTan3 = Graphics.FromImage(bmpTan3)
        grTan3.Clear(Color.White)

        Dim fntdraw9 As Font
        fntdraw9 = New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim brushTan3 As SolidBrush
        brushTan3 = New SolidBrush(Color.Black)
        Dim sizeTan As SizeF
        sizeTan = New SizeF

        Dim DrawStrTan3 As String = ""
        DrawStrTan3 = "探索結果"
        ' The height of this measured string is used as the row pitch for every table line drawn
        ' below.
        sizeTan = grTan3.MeasureString(DrawStrTan3, fntdraw9)
        Dim wid As Single = sizeTan.Width
        Dim hei As Single = sizeTan.Height
        Dim ypos As Single
        ' Group boundaries come from the search form. For example, FcsNbrV=4 and BariNbrV=7 give
        ' the spans 1–4, 5–7 and 8–(Msurf-1).
        L = 1
        BAFcs = FcsNbrV
        tfcs = BAFcs + 1
        tbari = BariNbrV
        jj = tbari + 1
        TfcsMax = Msurf - 1
        ' TTL(0) keeps the original total thickness; it is printed later as the "original" value
        ' in the total-thickness row.
        Call CalcTTL(TTL(0), 1, Msurf - 1)          '全厚の計算
        Call CalcTTL(TTL(1), L, BAFcs)          '第1面～第2群の計算
        Call CalcTTL(TTL(2), tfcs, tbari)       '第3群～第4面の計算
        Call CalcTTL(TTL(3), jj, TfcsMax)       '第4面～footの計算
        ' These four spacings are saved because the search overwrites Th(0), Th(BAFcs) and
        ' Th(tbari). Every exit path writes the saved values back.
        Dim Pobject1 As Object, Pimage1 As Object, Pbf1 As Object
        Pobject1 = Th(0)
        Pimage1 = Th(BAFcs)
        Pbf1 = Th(tbari)
        ThPower = Th(Msurf - 1)
        ' An object distance of 1e8 or more is treated as infinite: Th(0) is zeroed before any
        ' Gauss call.
        If Pobject1 >= 100000000.0# Then
            Th(0) = 0#
        End If
        ' Each result below divides by MC. When MC is 0, the other branch substitutes 1e15 or 0 so
        ' that no division is attempted.
        Call Gauss(1, BAFcs, MA, MB, MC, MD)

        '物点から第1群へのmatrix
        If MC <> 0 Then
            WW = -MA / MC
            Bc = -1.0# / MC
            W = (MD - 1.0#) / MC
            Ts = (1.0# - MA) / MC
        Else
            WW = 1.0E+15
            Bc = 1.0E+15
        End If
        Call Gauss(tfcs, tbari, MA, MB, MC, MD)

        ''2群の厚みを計算
        '第3面から第4面へのmatrix
        If MC <> 0 Then
            CC = -1.0# / MC
            Mp = (MD - 1.0#) / MC
            c = (1.0# - MA) / MC
        Else
            Bf = 1.0E+15
            CC = 1.0E+15
            Mp = 0.0#
            c = 0.0#
        End If

        '第4面からImagePointへのmatrix
        If jj <> TfcsMax Then
            Call Gauss(jj, TfcsMax, MA, MB, MC, MD)
            If MC <> 0 Then
                NP = -MC
                Bi = -1.0# / MC
                Ip = (MD - 1.0#) / MC
                Bp = (1.0# - MA) / MC
                CY = Bt(0)
                ' This solves the conjugate relation for the last span against the target image
                ' distance Bt(0). For example, Bi=20, CY=50, Bp=10 and Ip=5 give 1/20−1/40=0.025,
                ' so Tf=40−5=35.
                Tf = 1.0# / Bi - 1.0# / (CY - Bp)
                Tf = 1.0# / Tf - Ip
            Else
                NP = 0.0#
                Bi = 1.0E+15
                Ip = 0.0#
                Bp = 0.0#
                CY = Bt(0)
                Call CalcTTLA(cgDd, jj, TfcsMax)
                Tf = -(CY + cgDd)
                If ComAnalysis.Language = "ENG" Then
                    hyouji = "Power of the 3rd component is zero."
                Else
                    hyouji = "第3群のデータが不適切です（パワーが0）"
                    hyouji = hyouji & vbCrLf & "3群ズーム探索の対象外です。"
                End If
                ' At this point only Th(0) has been modified, so only that value needs restoring
                ' before leaving.
                MsgBox(hyouji, MsgBoxStyle.OkOnly, AppName)
                Th(0) = Pobject1
                Tansaku.Controls("FcsNbr").Focus()
                Call ReleaseTan3(grTan3, fntdraw9, brushTan3, bmpTan3)
                Exit Sub
            End If
        Else                      '第3面-第4群間隔がゼロのとき、
            CY = Bt(0)
            Tf = -CY
            Bi = 1.0E+15
            NP = 0.0#
            If ComAnalysis.Language = "ENG" Then
                hyouji = "Power of the 3rd component is zero."
            Else
                hyouji = "第3群のデータが不適切です（パワーが0）"
                hyouji = hyouji & vbCrLf & "3群ズーム探索の対象外です。"
            End If
            MsgBox(hyouji, MsgBoxStyle.OkOnly, AppName)
            Th(0) = Pobject1
            Tansaku.Controls("FcsNbr").Focus()
            Call ReleaseTan3(grTan3, fntdraw9, brushTan3, bmpTan3)
            Exit Sub
        End If
        ' The given spacing is written into Th(BAFcs) before Gauss(1, tbari), so the front matrix
        ' is built with it.
        Th(BAFcs) = BfGivenV     '第2群-3群間隔を仮置き設定

        '第4面から物点へのmatrix
        Call Gauss(1, tbari, MA, MB, MC, MD)
        If MC <> 0 Then
            ' V1 and V2 are the quantities from this front matrix that are used later. V1 sets the
            ' magnification ratio, and V2 is the base of the new Th(tbari).
            V1 = -1.0# / MC
            V2 = -MA / MC
            TbariStd = (MD - 1.0#) / MC
            TfcSTD = (1.0# - MA) / MC
        Else
            If ComAnalysis.Language = "ENG" Then
                hyouji = "Power of the 1st-2nd component is zero."
            Else
                hyouji = "第1、第2群のデータまたは(第1-2群間隔)が不適切です"
                hyouji = hyouji & vbCrLf & "　　　　　　(第1－2群のパワーが0）"
            End If
            MsgBox(hyouji, MsgBoxStyle.OkOnly, AppName)
            ' Here both Th(0) and Th(BAFcs) have been altered, so both are put back.
            Th(BAFcs) = Pimage1
            Th(0) = Pobject1
            Tansaku.Controls("FcsNbr").Focus()
            Call ReleaseTan3(grTan3, fntdraw9, brushTan3, bmpTan3)
            Exit Sub
        End If
        '第1,第3面のそれぞれの可動条件を求める．
        If NP = 0.0# Then
            ZoomBari1 = 1.0#
        Else
            ' This is the magnification the rear span must supply. For example, ZtargetV=120 and
            ' V1=60 give ZoomBari1=2.
            ZoomBari1 = ZtargetV / V1
        End If
        If NP <> 0.0# Then
            ' SetMag returns TfcSAng for the span jj..TfcsMax and sets ANGH nonzero when it cannot
            ' reach ZoomBari1. A nonzero ANGH aborts with the same restore-and-release sequence.
            Call SetMag(ZoomBari1, jj, TfcsMax, TfcSAng, TbariAng, ANGH)
            If ANGH <> 0 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Power of the 3rd component is zero.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("第3群のデータが不適切です（パワーが0）", MsgBoxStyle.OkOnly, AppName)
                End If
                Th(BAFcs) = Pimage1
                Th(0) = Pobject1
                Tansaku.Controls("FcsNbr").Focus()
                Call ReleaseTan3(grTan3, fntdraw9, brushTan3, bmpTan3)
                Exit Sub
            End If
        Else
            TfcSAng = Tf
        End If

        Th(BAFcs) = BfGivenV
        ' The new spacing after surface tbari is V2 plus the distance SetMag returned.
        Th(tbari) = V2 + TfcSAng

        '物点（第1面）から第4面へのmatrix----Mcc
        Call Gauss(1, Msurf - 1, MA, MB, MC, MD)
        Bwb = -1.0# / MC
        Aoa = -MA / MC
        Ip = (MD - 1.0#) / MC
        SBnr = (1.0# - MA) / MC
        ' Cgd stays 0, so the result column of the magnification row prints 0.00000.
        Cgd = 0.0#


        Dim gap As Single
        gap = 8.0
        ' The first row starts one row height below the top margin, leaving space above the
        ' header.
        ypos = 8.0 + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "             (Original Data)   Fixed Data"
        Else
            DrawStrTan3 = "             (     原データ)  探 索 結 果"
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        ' Th(0) was zeroed above for distances of 1e8 or more, so both conditions here mean an
        ' infinite object, and both columns print the infinite label.
        If Th(0) = 0# Or Th(0) >= 100000000.0# Then
            If ComAnalysis.Language = "ENG" Then
                FcsTotal = "     Infinite"
                NN = "     Infinite"
            Else
                FcsTotal = "       無限遠"
                NN = "       無限遠"
            End If
        Else
            ' The second Format right-aligns the text in 13 characters. For example, 12.5 becomes
            ' "12.50000" with five leading spaces, which keeps the columns lined up.
            FcsTotal = VB6.Format(Th(0), "0.00000")
            FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
            NN = VB6.Format(Pobject1, "0.00000")
            NN = VB6.Format(NN, "@@@@@@@@@@@@@")
        End If

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "  Obj Dist:  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "  物点距離:  (" & NN & ")" & FcsTotal
        End If

        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        ' The surface number is right-aligned in two characters. For example, 3 becomes " 3".
        Phis = VB6.Format(BAFcs, "0")
        Phis = VB6.Format(Phis, "@@")
        FcsTotal = VB6.Format(Th(BAFcs), "0.00000")
        FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
        NN = VB6.Format(Pimage1, "0.00000")
        NN = VB6.Format(NN, "@@@@@@@@@@@@@")

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "  Th(" & Phis & ")  :  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "    第" & Phis & "面:  (" & NN & ")" & FcsTotal
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        Phis = VB6.Format(tbari, "#0")
        Phis = VB6.Format(Phis, "@@")
        FcsTotal = VB6.Format(Th(tbari), "0.00000")
        FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
        NN = VB6.Format(Pbf1, "0.00000")
        NN = VB6.Format(NN, "@@@@@@@@@@@@@")

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "  Th(" & Phis & ")  :  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "    第" & Phis & "面:  (" & NN & ")" & FcsTotal
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        ' c now holds the sum of Th(1..Msurf-2) for the found configuration. It is shown against
        ' the original TTL(0).
        c = 0.0#
        For i = 1 To Msurf - 2
            c = c + Th(i)
        Next i

        FcsTotal = VB6.Format(c, "0.00000")
        FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
        NN = VB6.Format(TTL(0), "0.00000")
        NN = VB6.Format(NN, "@@@@@@@@@@@@@")

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "  Total Th:  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "    全  厚:  (" & NN & ")" & FcsTotal
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        Phis = VB6.Format(Msurf - 1, "0")
        Phis = VB6.Format(Phis, "@@")
        FcsTotal = VB6.Format(Aoa, "0.00000")
        FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
        NN = VB6.Format(Bt(0), "0.00000")
        NN = VB6.Format(NN, "@@@@@@@@@@@@@")

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "Image Dist:  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "  像点距離:  (" & NN & ")" & FcsTotal
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        FcsTotal = VB6.Format(Bwb, "0.00000")
        FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
        NN = VB6.Format(Efl(0), "0.00000")
        NN = VB6.Format(NN, "@@@@@@@@@@@@@")

        gap = 8.0
        ypos = ypos + hei
        If ComAnalysis.Language = "ENG" Then
            DrawStrTan3 = "    E.F.L.:  (" & NN & ")" & FcsTotal
        Else
            DrawStrTan3 = "  焦点距離:  (" & NN & ")" & FcsTotal
        End If
        grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

        ' The object-to-image distance and magnification rows are drawn only for a finite object,
        ' so an infinite object gives a table two rows shorter.
        If Th(0) <> 0.0# Then
            ' The found object-to-image distance is thickness plus object distance plus image
            ' distance. The original uses TTL(0), Pobject1 and Bt(0).
            TbariDATA = c + Th(0) + Aoa
            FcsTotal = VB6.Format(TbariDATA, "0.00000")
            FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
            TbariDATA = TTL(0) + Pobject1 + Bt(0)
            NN = VB6.Format(TbariDATA, "0.00000")
            NN = VB6.Format(NN, "@@@@@@@@@@@@@")

            gap = 8.0
            ypos = ypos + hei
            If ComAnalysis.Language = "ENG" Then
                DrawStrTan3 = "  O-I Dist:  (" & NN & ")" & FcsTotal
            Else
                DrawStrTan3 = "物像間距離:  (" & NN & ")" & FcsTotal
            End If
            grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)

            FcsTotal = VB6.Format(Cgd, "0.00000")
            FcsTotal = VB6.Format(FcsTotal, "@@@@@@@@@@@@@")
            NN = VB6.Format(BETA(0), "0.00000")
            NN = VB6.Format(NN, "@@@@@@@@@@@@@")

            gap = 8.0
            ypos = ypos + hei
            If ComAnalysis.Language = "ENG" Then
                DrawStrTan3 = "    Mag   :  (" & NN & ")" & FcsTotal
            Else
                DrawStrTan3 = "近軸横倍率:  (" & NN & ")" & FcsTotal
            End If
            grTan3.DrawString(DrawStrTan3, fntdraw9, Brushes.Black, gap, ypos)
        End If

        ' DataMemory row 0 holds, in order, the object distance, the two surface numbers, their
        ' new spacings, the total thickness, the image distance, the focal length and the
        ' magnification.
        DataMemory(0, 1) = Th(0)
        ' An object distance of 0 is stored as 1e15, both here and in Th(0), so the copy into
        ' ThTemp below also carries 1e15.
        If Th(0) = 0.0# Then
            Th(0) = 1.0E+15
            DataMemory(0, 1) = 1.0E+15
        End If

        DataMemory(0, 2) = BAFcs
        DataMemory(0, 3) = tbari
        DataMemory(0, 4) = Th(BAFcs)
        DataMemory(0, 5) = Th(tbari)
        DataMemory(0, 6) = c
        DataMemory(0, 7) = Aoa
        DataMemory(0, 8) = Bwb
        DataMemory(0, 9) = Cgd

        ' ThTemp takes a snapshot of the searched configuration before Th is put back, so this
        ' copy must happen before the restore lines.
        For i = 0 To Msurf
            ThTemp(i) = Th(i)
        Next i

        ' Th leaves exactly as it came in; only ThTemp and DataMemory carry the search result.
        Th(0) = Pobject1
        Th(BAFcs) = Pimage1
        Th(tbari) = Pbf1
        Th(Msurf - 1) = ThPower
        Tansaku.Kekka.Image = bmpTan3
        ' Nothing is passed for the bitmap because Kekka now displays it. Disposing it here would
        ' break the shown image.
        Call ReleaseTan3(grTan3, fntdraw9, brushTan3, Nothing)

    End Sub

    ''' <summary>
    ''' Disposes the drawing objects made by ZoomPosTan3. The bitmap is disposed only when one is
    ''' passed, which is what the error exits do because nothing displays it.
    ''' </summary>
    Private Sub ReleaseTan3(ByVal gr As Graphics, ByVal fnt As Font, ByVal br As SolidBrush, ByVal bmp As Bitmap)
        gr.Dispose()
        fnt.Dispose()
        br.Dispose()
        If bmp IsNot Nothing Then bmp.Dispose()
    End Sub


End Module
