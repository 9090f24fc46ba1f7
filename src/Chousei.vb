' Implements a dialog that rescales a chosen run of surfaces, from a start surface to an end
' surface, so that the run reaches a target focal length or a plain scale factor. It then shows
' paraxial values for that run and for the whole system before and after the change. BubunOld
' works out the current values and BubunFocus and draws the "before" panel. BubunNew scales a copy
' of the curvatures and thicknesses, draws the "after" panel, and leaves the scaled data in CvTemp
' and ThTemp while cv and Th hold the originals again. Rewrite copies that scaled data back into
' the live arrays and the MIVIRO.Lens grid, so it must run only after BubunNew. The text boxes
' check the surface numbers and target value, and the buttons repeat those checks before running
' each step.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' The form declares no fields of its own. It reads and writes the shared arrays cv, Th, CvTemp and
''' ThTemp, and the values BubunStartV, BubunEndV, BubunTargetV, BubunFocus, scaletype, YugenFlag
''' and Msurf.
''' </summary>
Friend Class Chousei
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the "before" table into a new 360x180 bitmap, with a Component column and a Whole
    ''' column. FX, Bfx and tt fill the component column. fa, Btv and tta fill the whole-system
    ''' column, and Btv and Betav also give the whole-system image distance and magnification.
    ''' </summary>
    Private Sub BubunZenkeiBefore(ByRef ffx As Object, ByRef ffa As Object, ByRef tt As Object, ByRef tta As Object, ByRef Bfx As Object, ByRef Bfa As Object, ByRef FX As Object, ByRef fa As Object, ByRef Btv As Object, ByRef Betav As Object)
        Dim JJY As Double
        Dim temps As String
        Dim JJform As Short
        Dim cimage As New System.Drawing.Bitmap(360, 180)
        Dim cg As Graphics = Graphics.FromImage(cimage)
        Dim f As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF

        cg.Clear(Color.White)
        BeforeOut.Visible = True

        Dim x As Single = 8
        Dim y As Single = 8
        If Language = "ENG" Then
            cg.DrawString("Current paraxial values", f, Brushes.Blue, x, y)
        Else
            cg.DrawString("現在の近軸データ", f, Brushes.Blue, x, y)
        End If
        If Language = "ENG" Then
            size = cg.MeasureString("   Parax", f)
        Else
            size = cg.MeasureString("近軸諸値", f)
        End If

        ' Each row is one measured text height below the previous one, so the row spacing follows
        ' the font rather than a fixed pixel step.
        JJY = size.Height
        y += JJY
        x = 8
        Dim hou As String
        If Language = "ENG" Then
            hou = "                 Component        Whole"
        Else
            hou = "                    部分系       全  系"
        End If
        cg.DrawString(hou, f, Brushes.Black, x, y)
        ' Only when YugenFlag is 1 does the table get two extra whole-system rows. The first is
        ' the object-to-image distance: total thickness tta plus the leading gap Th(0) plus the
        ' image distance Btv. The second is the magnification Betav.
        If YugenFlag = 1 Then
            temps = ""
            ' Conv1355 writes the formatted text of the value into temps. Later rows append a
            ' second formatted value to the same row string.
            Conv1355(temps, tta + Th(0) + Btv)
            If Language = "ENG" Then
                hou = "    O-I Dist:             " & temps
            Else
                hou = "  物像間距離:             " & temps
            End If

            y += JJY
            x = 8
            cg.DrawString(hou, f, Brushes.Black, x, y)
            Conv1355(temps, Betav)
            If Language = "ENG" Then
                hou = "         Mag:             " & temps
            Else
                hou = "  近軸横倍率:             " & temps
            End If

            y += JJY
            x = 8
            cg.DrawString(hou, f, Brushes.Black, x, y)
        End If
        JJform = 0
        If YugenFlag = 1 Then
            JJform = 2
        End If
        temps = ""
        Conv1355(temps, FX)
        If Language = "ENG" Then
            hou = "     E.F.L. :" & temps
        Else
            hou = "     E.F.L. :" & temps
        End If
        Conv1355(temps, fa)
        hou = hou & temps

        y += JJY
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)


        ' The image-distance row pairs the component's Bfx with the whole system's Btv. The Bfa
        ' argument is not read here.
        Conv1355(temps, Bfx)

        If Language = "ENG" Then
            hou = "  Image Dist:" & temps
        Else
            hou = "       Bf   :" & temps
        End If
        Conv1355(temps, Btv)
        hou = hou & temps

        y += JJY
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)

        Conv1355(temps, tt)

        If Language = "ENG" Then
            hou = " Overall len:" & temps
        Else
            hou = "      全  厚:" & temps
        End If

        Conv1355(temps, tta)
        hou = hou & temps

        y += JJY
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)

        ' The "surface 1 to image" row is thickness plus image distance for each column. For
        ' example, tt = 20 with Bfx = 45 prints 65.
        Conv1355(temps, tt + Bfx)

        If Language = "ENG" Then
            hou = " Srf1 to Img:" & temps
        Else
            hou = "      全  長:" & temps
        End If

        Conv1355(temps, tta + Btv)
        hou = hou & temps

        y += JJY
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)
        cg.Dispose()
        f.Dispose()
        s.Dispose()
        ' The new bitmap replaces the panel's image before the previous image is disposed, so the
        ' PictureBox never holds a disposed image.
        Dim oldImage As System.Drawing.Image = BeforeOut.Image
        BeforeOut.Image = cimage
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the "after scaling" table in the same layout as BubunZenkeiBefore, using the values
    ''' BubunNew passes in. The result is assigned to AfterOut.Image.
    ''' </summary>
    Private Sub BubunZenkeiAfter(ByRef ffx As Object, ByRef ffa As Object, ByRef tt As Object, ByRef tta As Object, ByRef Bfx As Object, ByRef Bfa As Object, ByRef FX As Object, ByRef fa As Object, ByRef Btv As Object, ByRef Betav As Object)
        Dim jcalc As Double
        Dim temps As String
        Dim js As Short
        Dim f As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF
        Dim x, y As Single
        Dim cimage As New System.Drawing.Bitmap(360, 180)
        Dim cg As Graphics = Graphics.FromImage(cimage)
        cg.Clear(Color.White)
        AfterOut.Visible = True

        x = 8
        y = 8
        If Language = "ENG" Then
            cg.DrawString("  Parax data after scaling", f, Brushes.Blue, x, y)
        Else
            cg.DrawString("スケーリング後の近軸データ", f, Brushes.Blue, x, y)
        End If

        If Language = "ENG" Then
            size = cg.MeasureString("   Parax", f)
        Else
            size = cg.MeasureString("近軸諸値", f)
        End If
        jcalc = size.Height
        y += jcalc
        x = 8
        Dim hou As String
        If Language = "ENG" Then
            hou = "                 Component        Whole"
        Else
            hou = "                    部分系       全  系"
        End If
        cg.DrawString(hou, f, Brushes.Black, x, y)
        If YugenFlag = 1 Then
            temps = ""
            Conv1355(temps, tta + Th(0) + Btv)
            If Language = "ENG" Then
                hou = "    O-I dist:             " & temps
            Else
                hou = "  物像間距離:             " & temps
            End If

            y += jcalc
            x = 8
            cg.DrawString(hou, f, Brushes.Black, x, y)

            Conv1355(temps, Betav)
            If Language = "ENG" Then
                hou = "         Mag:             " & temps
            Else
                hou = "  近軸横倍率:             " & temps
            End If

            y += jcalc
            x = 8
            cg.DrawString(hou, f, Brushes.Black, x, y)
        End If
        js = 0
        If YugenFlag = 1 Then
            js = 2
        End If
        temps = ""
        Conv1355(temps, FX)
        If Language = "ENG" Then
            hou = "     E.F.L. :" & temps
        Else
            hou = "   焦点距離 :" & temps
        End If
        Conv1355(temps, fa)
        hou = hou & temps

        y += jcalc
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)

        Conv1355(temps, Bfx)

        If Language = "ENG" Then
            hou = "  Image Dist:" & temps
        Else
            hou = "   像点距離 :" & temps
        End If
        Conv1355(temps, Btv)
        hou = hou & temps

        y += jcalc
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)

        Conv1355(temps, tt)
        If Language = "ENG" Then
            hou = " Overall len:" & temps
        Else
            hou = "      全  厚:" & temps
        End If
        Conv1355(temps, tta)
        hou = hou & temps

        y += jcalc
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)

        Conv1355(temps, tt + Bfx)
        If Language = "ENG" Then
            hou = " Srf1 to Img:" & temps
        Else
            hou = "      全  長:" & temps
        End If
        Conv1355(temps, tta + Btv)
        hou = hou & temps

        y += jcalc
        x = 8
        cg.DrawString(hou, f, Brushes.Black, x, y)
        AfterOut.Image = cimage

    End Sub

    ''' <summary>
    ''' Commits the scaled prescription: it copies CvTemp and ThTemp back into cv and Th, and writes
    ''' the radii and gaps of the component into the MIVIRO.Lens grid. It relies on BubunNew having
    ''' left the scaled values in CvTemp and ThTemp.
    ''' </summary>
    Private Sub Rewrite()
        Dim temp As Double
        Dim js, js1 As Short
        Dim temps As String
        Dim amin, flm As Short
        Dim odr1, odr2 As Graphics

        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        Dim f As New System.Drawing.Font("MS 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF


        ' Radius is the reciprocal of curvature, and a zero curvature (flat surface) stores radius
        ' 0 instead of dividing by zero. For example, cv = 0.016667 gives Rd ≈ 60.
        For js = 0 To Msurf
            cv(js) = CvTemp(js)
            Rd(js) = 0
            If cv(js) <> 0 Then
                Rd(js) = 1 / cv(js)
            End If
            Th(js) = ThTemp(js)
        Next

        For js = BubunStartV To BubunEndV
            temp = Rd(js)
            ' Values print with six decimals, for example 123.4 becomes "123.400000". Non-zero
            ' values of magnitude 9999999.99999 or more, or below 0.00001, switch to exponent
            ' form, so 0.000001 becomes "1.00000E-06".
            temps = VB6.Format(temp, "########0.000000")
            If temp = 0 Then
            ElseIf (System.Math.Abs(temp) >= 9999999.99999 Or System.Math.Abs(temp) < 0.00001) Then
                temps = VB6.Format(temp, "0.00000E+00")
            Else
            End If

            ' The "@" mask right-aligns the text in a 16-character field, which is the column
            ' width the grid cells use.
            temps = VB6.Format(temps, "@@@@@@@@@@@@@@@@")
            MIVIRO.Lens(0, js).Value = temps
            ' Gaps are written for each component surface except the end surface, matching
            ' BubunNew, which scales thicknesses only up to the surface before the end.
            If js <> BubunEndV Then
                temp = Th(js)
                temps = VB6.Format(temp, "########0.000000")
                If temp = 0 Then
                ElseIf (System.Math.Abs(temp) >= 9999999.99999 Or System.Math.Abs(temp) < 0.00001) Then
                    temps = VB6.Format(temp, "0.00000E+00")
                Else
                End If
                temps = VB6.Format(temps, "@@@@@@@@@@@@@@@@")
                MIVIRO.Lens(2, js).Value = temps
            End If
        Next

        amin = 0
        flm = 0
        ' ConfirmE reports through amin. Only when it comes back 0 does the method refresh the
        ' last gap, show the confirmation and close the form. Otherwise the form stays open with
        ' no message.
        ConfirmE(flm, amin)
        If amin = 0 Then
            ' This cell uses a lower switch-over to exponent form, 100000 instead of
            ' 9999999.99999, than the loop above.
            temp = Th(Msurf - 1)
            temps = VB6.Format(temp, "########0.000000")
            If temp = 0 Then
            ElseIf (System.Math.Abs(temp) >= 100000.0# Or System.Math.Abs(temp) < 0.00001) Then
                temps = VB6.Format(temp, "0.00000E+00")
            Else
            End If
            temps = VB6.Format(temps, "@@@@@@@@@@@@@@@@")
            MIVIRO.Lens(2, Msurf - 1).Value = temps
            If Language = "ENG" Then
                MsgBox("Lens data updated", , AppName)
            Else
                MsgBox("レンズデータは更新しました。このプロンプトを閉じます。", , AppName)
            End If
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Runs a trial scaling. It backs up cv and Th, scales the component, computes component and
    ''' whole-system paraxial values, and then swaps the arrays back. Afterwards the live data is
    ''' unchanged and CvTemp/ThTemp hold the scaled version for Rewrite. BubunOld must have run
    ''' first, because the focal-length mode divides by BubunFocus.
    ''' </summary>
    Private Sub BubunNew()
        Dim js, js1, js2, js3 As Short
        Dim js5 As Double
        Dim jjc11, jdnp, jjs, js6, jf, jjc22, jjc1, jjc2, jjc3, jjc4, jjc5, jjc As Double
        Dim temps As String
        Dim jam As Short
        Dim bim As Double

        Dim odr2 As Graphics

        odr2 = AfterOut.CreateGraphics

        Dim f As New System.Drawing.Font("MS 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF

        jam = 0

        odr2.Clear(Color.White)

        ' Copies surfaces 0 through Msurf so that a failed Gauss call or the final swap can
        ' restore every surface.
        For js = 0 To Msurf
            CvTemp(js) = cv(js)
            ThTemp(js) = Th(js)
        Next

        js2 = CShort(BubunStartV)
        js3 = CShort(BubunEndV)

        ' In scale-factor mode the entry is the factor itself. Otherwise the factor is target
        ' focal length over current focal length. For example, a target of 60 with BubunFocus 50
        ' gives jdnp = 1.2.
        If scaletype = 1 Then
            jdnp = CDbl(BubunTargetV)
        Else
            jdnp = CDbl(BubunTargetV / BubunFocus)
        End If
        ' Dividing curvature by the factor multiplies each radius by it. With jdnp = 1.2,
        ' curvature 0.02 (radius 50) becomes 0.016667 (radius 60). A zero factor sets the
        ' curvatures to 0 rather than dividing by zero.
        For js = js2 To js3
            If jdnp = 0 Then
                cv(js) = 0
            Else
                cv(js) = cv(js) / (jdnp)
            End If
        Next
        ' Gaps inside the component grow by the same factor, so a gap of 5 becomes 6. The gap
        ' after the end surface is left unchanged.
        For js = js2 To js3 - 1
            Th(js) = Th(js) * jdnp
        Next
        jjc = 0
        ' The start surface is raised to at least 1 before summing, so Th(0) is never counted in
        ' the component thickness jjc.
        If js2 = 0 Then
            js2 = 1
        End If
        For js = js2 To js3 - 1
            jjc = jjc + Th(js)
        Next
        Dim jtotth As Double = 0
        ' jtotth sums gaps 1 through Msurf-2, the whole-system thickness, taken after the
        ' component gaps were scaled.
        For js = 1 To Msurf - 2
            jtotth = jtotth + Th(js)
        Next

        ' Gauss fills its third, fifth and sixth outputs for the component range. The paraxial
        ' values below all divide by the fifth output, bim.
        Gauss(js2, js3, js5, jf, bim, jjs)
        ' A zero bim would make every derived value infinite. The original data is put back from
        ' the backup, an error is shown, and nothing is drawn.
        If bim = 0 Then
            jam = 1
            For js = 0 To Msurf
                cv(js) = CvTemp(js)
                Th(js) = ThTemp(js)
            Next

            If Language = "ENG" Then
                MsgBox("Invalid entry.", MsgBoxStyle.Exclamation, "Scaling")
            Else
                MsgBox("入力データエラー", MsgBoxStyle.Exclamation, " スケーリング")
            End If
            Ctarget.Focus()

            Exit Sub
        End If
        Dim jd, jdp, jd1, jd2, jd3 As Double
        ' The value labelled E.F.L. is -1/bim, and the image distance is -js5/bim. For example,
        ' bim = -0.02 and js5 = 0.9 give E.F.L. 50 and image distance 45.
        jd = (jjs - 1) / bim
        jdp = (1 - js5) / bim
        jd1 = -1 / bim
        jd2 = jjs / bim
        jd3 = -js5 / bim

        If jam = 0 Then
            js2 = 1
            js3 = Msurf - 1
            ' The same Gauss call over surfaces 1 to Msurf-1 covers the whole system. Parax also
            ' returns jjc11 and jjc22, which are shown as the whole-system image distance and
            ' magnification.
            Gauss(js2, js3, js5, jf, bim, jjs)
            Parax(jjc1, jjc2, jjc3, jjc4, jjc5, jjc11, jjc22, js5, jf, bim, jjs)
            jjc1 = (jjs - 1) / bim
            jjc2 = (1 - js5) / bim
            jjc3 = -1 / bim
            jjc4 = jjs / bim
            jjc5 = -js5 / bim
        End If
        ' The swap puts the original values back in cv and Th and keeps the scaled values in
        ' CvTemp and ThTemp. The rest of the program still sees unscaled data until Rewrite runs.
        For js1 = 0 To Msurf

            js6 = cv(js1)
            cv(js1) = CvTemp(js1)
            CvTemp(js1) = js6
            js6 = Th(js1)
            Th(js1) = ThTemp(js1)
            ThTemp(js1) = js6

        Next

        ' The arguments map by position onto BubunZenkeiAfter's parameters. jd1 and jd3 give the
        ' component focal length and image distance, and jjc3, jjc11 and jjc22 give the
        ' whole-system values.
        BubunZenkeiAfter(jd2, jjc4, jjc, jtotth, jd3, jjc5, jd1, jjc3, jjc11, jjc22)


        Ctarget.Focus()

    End Sub

    ''' <summary>
    ''' Computes the current paraxial values of the chosen component and of the whole system without
    ''' changing any data, draws them in the "before" panel, and stores the component focal length
    ''' in BubunFocus for later checks and for BubunNew.
    ''' </summary>
    Private Sub BubunOld()
        Dim js, js1, js2, js3 As Short
        Dim js5, jjs, jf, jjc11 As Double
        Dim jjc1, jjc2, jjc3, jjc4, jjc5 As Double
        Dim jjcc1, jjcc2 As Double
        Dim temps As String
        Dim jam As Short
        Dim jjc As Double
        Dim odr1, odr2 As Graphics

        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        Dim f As New System.Drawing.Font("MS 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF

        jam = 0
        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)

        js2 = CShort(BubunStartV)
        js3 = CShort(BubunEndV)

        jjc = 0
        If js2 = 0 Then
            js2 = 1
        End If
        For js = js2 To js3 - 1

            jjc = jjc + Th(js)
        Next

        ' Here Gauss's third output goes into jjc11 and its fifth into js5. This is the same order
        ' of outputs as in BubunNew, held in variables with different names.
        Gauss(js2, js3, jjc11, jf, js5, jjs)
        ' A zero fifth output means the component has no finite focal length to scale. The method
        ' stops before BubunFocus is updated.
        If js5 = 0 Then
            jam = 1
            If Language = "ENG" Then
                MsgBox("The component is inappropiate for this function.", MsgBoxStyle.Exclamation, "Scaling")
            Else
                MsgBox("データ、面番号が不適切です。", MsgBoxStyle.Exclamation, " スケーリング")
            End If
            StartNbr.Focus()

            Exit Sub
        End If

        Dim jd, jdp, jd1, jd2, jd3, jtotth As Double

        ' These use the same formulas as in BubunNew. jd1 = -1/js5 becomes BubunFocus, and it is
        ' the denominator of the focal-length scale factor.
        jd = (jjs - 1) / js5
        jdp = (1 - jjc11) / js5
        jd1 = -1 / js5
        jd2 = jjs / js5
        jd3 = -jjc11 / js5
        BubunFocus = jd1

        js2 = 1
        js3 = Msurf - 1
        ' The whole-system Gauss and Parax run reuses the component variables, so the component
        ' results must already be saved in jd..jd3 at this point.
        Gauss(js2, js3, jjc11, jf, js5, jjs)
        Parax(jjc1, jjc2, jjc3, jjc4, jjc5, jjcc1, jjcc2, jjc11, jf, js5, jjs)

        jtotth = 0
        For js1 = 1 To Msurf - 2

            jtotth = jtotth + Th(js1)

        Next

        BubunZenkeiBefore(jd2, jjc4, jjc, jtotth, jd3, jjc5, jd1, jjc3, jjcc1, jjcc2)

        Ctarget.Focus()

    End Sub

    ''' <summary>
    ''' Clicking selects the whole entry, so typing replaces it instead of inserting into it.
    ''' </summary>
    Private Sub Ctarget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ctarget.Click

        Ctarget.SelectionStart = Ctarget.TextLength
        Ctarget.SelectAll()
    End Sub

    ''' <summary>
    ''' The text on entry is kept in Tag, and the Escape handler in KeyUp restores it.
    ''' </summary>
    Private Sub Ctarget_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ctarget.Enter
        Ctarget.Tag = Ctarget.Text
        Ctarget.SelectionStart = Ctarget.TextLength
        Ctarget.SelectAll()
    End Sub

    ''' <summary>
    ''' Up and Down move focus along the form's chain: StartNbr, EndNbr, PreScaleButton, Ctarget,
    ''' ExecButton, ExeUpdButton, Shuryou, HelpButton. Other keys are flagged as handled.
    ''' </summary>
    Private Sub Ctarget_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Ctarget.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            PreScaleButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ExecButton.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the target value and checks it against the current focal length. Every other
    ''' character goes through InpFloat, and the key itself is then suppressed.
    ''' </summary>
    Private Sub Ctarget_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ctarget.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim temp, hen, bks As String
        temp = Chr(KeyAscii)
        bks = vbBack
        hen = vbCr

        If temp = hen Then

            TempText = ""

            BubunTargetV = Val(Ctarget.Text)
            Ctarget.Text = VB6.Format(BubunTargetV, "0.000000")
            ' Zero stays "0.000000". Non-zero magnitudes of 100000 or more, or below 0.00001, use
            ' exponent form. The Leave handler uses 9999999.99999 as the upper limit instead.
            If BubunTargetV = 0 Then
            ElseIf (System.Math.Abs(BubunTargetV) >= 100000.0# Or System.Math.Abs(BubunTargetV) < 0.00001) Then
                Ctarget.Text = VB6.Format(BubunTargetV, "0.000000E+00")
            Else
            End If
            Ctarget.Text = VB6.Format(Ctarget.Text, "@@@@@@@@@@@@@@@@")

            ' BubunOld runs first so that BubunFocus reflects the current surfaces before the sign
            ' check.
            BubunOld()
            ' In focal-length mode the target must have the same sign as the current focal length.
            ' BubunFocus = -40 with a target of 50 gives -2000 and is rejected, while a target of
            ' -50 gives 2000 and passes.
            Dim js1 As Double = BubunFocus * BubunTargetV
            If scaletype = 1 Then
                If BubunTargetV <= 0 Then
                    If Language = "ENG" Then
                        MsgBox("Invalid entry.", MsgBoxStyle.Exclamation, "Data error")
                    Else
                        MsgBox("スケーリング率が、0か負です。", MsgBoxStyle.Exclamation, "データ入力エラー")
                    End If
                    KeyAscii = 0
                    Ctarget.Focus()
                    GoTo eKeyPressHandler
                End If
            Else
                If js1 <= 0 Then

                    If Language = "ENG" Then
                        MsgBox("Invalid entry.", MsgBoxStyle.Exclamation, "Data error")
                    Else
                        MsgBox("スケーリングの焦点距離が、0か現在値と異符号です。", MsgBoxStyle.Exclamation, "データ入力エラー")
                    End If
                    KeyAscii = 0
                    Ctarget.Focus()
                    GoTo eKeyPressHandler
                End If
            End If
            KeyAscii = 0
            Ctarget.Focus()

        Else
            ' InpFloat edits the box with the typed character, with 16 as the field width. Setting
            ' KeyAscii to 0 afterwards stops the TextBox from inserting the character a second
            ' time.
            Call InpFloat(Ctarget, 16, temp, 1)
            KeyAscii = 0
            Ctarget.Focus()
        End If

' Every path that reaches this label has set KeyAscii to 0, so the key is swallowed and the text
' is reselected.
eKeyPressHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Ctarget.SelectionStart = Ctarget.TextLength
            Ctarget.SelectAll()
        End If
    End Sub

    Private Sub Ctarget_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Ctarget.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Ctarget.Text = Ctarget.Tag
            Ctarget.SelectionStart = Ctarget.TextLength
            Ctarget.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box parses and reformats the value like Enter does, but does not run BubunOld or
    ''' the sign check.
    ''' </summary>
    Private Sub Ctarget_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ctarget.Leave
        TempText = ""

        BubunTargetV = Val(Ctarget.Text)
        Ctarget.Text = VB6.Format(BubunTargetV, "0.000000")
        If BubunTargetV = 0 Then
        ElseIf (System.Math.Abs(BubunTargetV) >= 9999999.99999 Or System.Math.Abs(BubunTargetV) < 0.00001) Then
            Ctarget.Text = VB6.Format(BubunTargetV, "0.000000E+00")
        Else
        End If

        Ctarget.Text = VB6.Format(Ctarget.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub EndNbr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EndNbr.Click
        EndNbr.SelectionStart = EndNbr.TextLength
        EndNbr.SelectAll()
    End Sub

    Private Sub EndNbr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EndNbr.Enter
        EndNbr.Tag = EndNbr.Text
        EndNbr.SelectionStart = EndNbr.TextLength
        EndNbr.SelectAll()
    End Sub

    Private Sub EndNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EndNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            StartNbr.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            PreScaleButton.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter right-aligns the end number to 4 characters and rereads both surface numbers. It
    ''' requires start ≥ 1, end ≤ Msurf-1 and end &gt; start. On success it resets the target to
    ''' zero. On any failure it blanks the target box. In both cases it paints over both panels with
    ''' their back colour.
    ''' </summary>
    Private Sub EndNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EndNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim odr1, odr2 As Graphics
        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics


        Dim temp, hen, bks As String
        temp = Chr(KeyAscii)
        bks = vbBack
        hen = vbCr


        If temp = hen Then
            TempText = ""
            EndNbr.Text = VB6.Format(EndNbr.Text, "@@@@")
            KeyAscii = 0
            BubunEndV = Val(EndNbr.Text)
            BubunStartV = Val(StartNbr.Text)
            If BubunStartV < 1 Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface nmuber.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("1～" & Msurf - 1 & "の面番号を指定してください。", MsgBoxStyle.OkOnly, AppName)
                End If
                GoTo continue_CHOUSEI_keydown
            End If
            If Msurf - 1 < BubunEndV Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface nmuber.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("1～" & Msurf - 1 & "の面番号を指定してください。", MsgBoxStyle.OkOnly, AppName)
                End If
                GoTo continue_CHOUSEI_keydown
            End If
            If BubunEndV <= BubunStartV Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface nmuber.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("開始面番号 < 最終面番号 が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                StartNbr.Focus()
                GoTo continue_CHOUSEI_keydown
            End If

            Ctarget.Text = RSet("0.000000", 16)
            odr1.Clear(BeforeOut.BackColor)
            odr2.Clear(AfterOut.BackColor)
            eventArgs.Handled = True
            KeyAscii = 0
            EndNbr.Focus()
            Exit Sub
        Else
            ' InpInt handles the typed digit within a 4-character field, and the key is then
            ' swallowed.
            Call InpInt(EndNbr, 4, temp)
            eventArgs.Handled = True
            KeyAscii = 0
            EndNbr.SelectionStart = EndNbr.TextLength
            EndNbr.SelectAll()
            Exit Sub
        End If
' Only the validation failures reach this label. The blanked target makes the user re-enter a
' value for the new range.
continue_CHOUSEI_keydown:

        Ctarget.Text = "                "
        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EndNbr.SelectionStart = EndNbr.TextLength
            EndNbr.SelectAll()
        End If
    End Sub

    Private Sub EndNbr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EndNbr.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            EndNbr.Text = EndNbr.Tag
            EndNbr.SelectionStart = EndNbr.TextLength
            EndNbr.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' A changed surface range invalidates any target and result shown, so leaving the box resets
    ''' the target and paints over both panels.
    ''' </summary>
    Private Sub EndNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EndNbr.Leave

        Dim odr1, odr2 As Graphics
        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        TempText = ""
        EndNbr.Text = VB6.Format(EndNbr.Text, "@@@@")
        Ctarget.Text = RSet("0.000000", 16)
        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)
    End Sub

    ''' <summary>
    ''' Runs a trial: it checks the licence and term, validates the surface range, refreshes the
    ''' "before" values, checks the target against them, and calls BubunNew. The lens data itself is
    ''' not changed.
    ''' </summary>
    Private Sub ExecButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExecButton.Click

        Dim FileSecur As Object
        ' DLLflag chooses between the built-in Check2DriveSerial and the one in CheckDrive.Common.
        ' Both return a level in FileSecur, and any level below 2 ends the program at once through
        ' End.
        If (DLLflag = 0) Then
            FileSecur = Check2DriveSerial()
        Else
            Dim cm As New CheckDrive.Common
            FileSecur = cm.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, _
            TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If
        If (FileSecur < 2) Then
            End
        End If
        ' TermLimitV and IssueDateV are OLE automation dates. A current date after the limit or
        ' before the issue date shows a message and ends the program.
        If Date.FromOADate(TermLimitV) < DateValue(Now) Then
            If Language = "ENG" Then
                MsgBox("Out of licensed term.", , AppName)
            Else
                MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", , AppName)
            End If
            End
        ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then
            If Language = "ENG" Then
                MsgBox("Out of licensed term.", , AppName)
            Else
                MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", , AppName)
            End If
            End
        End If
        BubunStartV = Val(StartNbr.Text)
        BubunEndV = Val(EndNbr.Text)
        Dim temp As Double
        If BubunStartV < 1 Then
            If Language = "ENG" Then
                MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        ElseIf Msurf - 1 < BubunEndV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        ElseIf BubunEndV <= BubunStartV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            BubunOld()
            temp = BubunFocus * BubunTargetV
            If scaletype = 1 Then
                If BubunTargetV <= 0 Then

                    If Language = "ENG" Then
                        MsgBox("Invalid entry.", MsgBoxStyle.Exclamation, "Data Error")
                    Else
                        MsgBox("スケーリング率が、0か負です。", MsgBoxStyle.Exclamation, "データ入力エラー")
                    End If
                    Ctarget.Focus()
                    Exit Sub
                End If
            Else
                If temp <= 0 Then

                    ' The form is disabled while the message box is open and enabled again
                    ' afterwards.
                    Me.Enabled = False
                    If Language = "ENG" Then
                        MsgBox("Invalid entry.", MsgBoxStyle.Exclamation, "Data Error")
                    Else
                        MsgBox("ｽｹｰﾘﾝｸﾞ後のｆ値が、0か現在値と異符号です。", MsgBoxStyle.Exclamation, "データ入力エラー")
                    End If
                    Me.Enabled = True
                    Ctarget.Focus()
                    Exit Sub
                End If
            End If
            BubunNew()
            Ctarget.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move focus to the neighbouring controls in the form's chain.
    ''' </summary>
    Private Sub ExecButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ExecButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            Ctarget.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ExeUpdButton.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the dialog: it points help at the help file next to the executable, positions the
    ''' form relative to MIVIRO, localises the labels, fills in default surface numbers 1 and
    ''' Msurf-1 and a zero target, and disables the main windows while it is open.
    ''' </summary>
    Private Sub Chousei_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim odr1, odr2 As Graphics

        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF
        Dim amin As Short


        Dim FText As System.IO.FileInfo
        FText = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        HelpProvider1.HelpNamespace = FText.Directory.FullName & "\hlp\MIVIRO.chm"

        ' OutCHY and OutCHX hold the offset saved by FormClosed, so the dialog reopens where the
        ' user last left it relative to MIVIRO.
        Me.Top = MIVIRO.Top + OutCHY
        Me.Left = MIVIRO.Left + OutCHX
        If Language = "ENG" Then
            Label1.Text = "Component for scaling"
            Label2.Text = "Start Surf："
            Label3.Text = "  End Surf："
            PreScaleButton.Text = "Confirm values before scaling"
            Label4.Text = "Target EFL for scaling"
            ExecButton.Text = "Try scaling and confirm values"
            ExeUpdButton.Text = "Scale and update data"
            Shuryou.Text = "Close"
            HelpButton.Text = "Help [F1]"
            Label6.Text = "Paraxial values before scaling"
            Label5.Text = "Paraxial values after scaling"
        Else
            Label1.Text = "スケーリングしたい部分系"
            Label2.Text = "開始面番号："
            Label3.Text = "最終面番号："
            PreScaleButton.Text = "スケーリング前の値確認"
            Label4.Text = "スケーリングの目標焦点距離"
            ExecButton.Text = "スケーリング試行＆値確認"
            ExeUpdButton.Text = "スケーリング＆データ更新"
            Shuryou.Text = "閉じる"
            HelpButton.Text = "ヘルプ [F1]"
            Label6.Text = "スケーリング実行前の近軸諸値"
            Label5.Text = "スケーリング実行後の近軸諸値"
        End If
        amin = 1
        StartNbr.Text = RSet(amin.ToString("0"), 4)
        EndNbr.Text = RSet((Msurf - 1).ToString("0"), 4)
        ' scaletype 1 means the entry is a scale factor. Any other value means it is a target
        ' focal length, which matches the choice made in BubunNew.
        If scaletype <> 1 Then
            If Language = "ENG" Then
                Label4.Text = "Enter E.F.L."
            Else
                Label4.Text = "焦点距離を指定してください"
            End If
        Else
            If Language = "ENG" Then
                Label4.Text = "Enter scaling factor"
            Else
                Label4.Text = "拡大率を指定してください"
            End If
        End If
        amin = 0
        Ctarget.Text = RSet(amin.ToString("0.000000"), 16)

        odr1.Clear(Color.White)
        odr2.Clear(Color.White)
        StartNbr.Focus()
        ' The main form, and LensDrawG when LensDrawnFlag is 1, are disabled here and enabled
        ' again in FormClosed, so the lens data cannot change while a scaling is pending.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Saves the dialog's offset from MIVIRO for next time, enables the windows that Load disabled,
    ''' and returns focus to the lens grid.
    ''' </summary>
    Private Sub Chousei_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        OutCHY = Me.Top - MIVIRO.Top
        OutCHX = Me.Left - MIVIRO.Left
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
        MIVIRO.Lens.Focus()
    End Sub

    Private Sub Shuryou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Shuryou.Click
        Me.Close()
    End Sub

    Private Sub Shuryou_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Shuryou.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            ExeUpdButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            HelpButton.Focus()
        End If
    End Sub

    Private Sub StartNbr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartNbr.Click
        StartNbr.SelectionStart = StartNbr.TextLength
        StartNbr.SelectAll()
    End Sub

    Private Sub StartNbr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartNbr.Enter
        StartNbr.Tag = StartNbr.Text
        StartNbr.SelectionStart = StartNbr.TextLength
        StartNbr.SelectAll()
    End Sub

    Private Sub StartNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StartNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            EndNbr.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter right-aligns and rereads both surface numbers and applies the same three range checks
    ''' as EndNbr. Other characters go to InpInt. Each exit path disposes the Graphics, font and
    ''' brush it created.
    ''' </summary>
    Private Sub StartNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StartNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim temp, hen, bks As String
        Dim odr1, odr2 As Graphics
        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        Dim f As New System.Drawing.Font("MS 明朝", 10, FontStyle.Regular)
        Dim s As New System.Drawing.SolidBrush(Color.Black)
        Dim size As New SizeF

        temp = Chr(KeyAscii)
        bks = vbBack
        hen = vbCr

        If temp = hen Then
            TempText = ""
            StartNbr.Text = VB6.Format(StartNbr.Text, "@@@@")
            BubunStartV = Val(StartNbr.Text)
            BubunEndV = Val(EndNbr.Text)
            If BubunStartV < 1 Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface number.")
                Else
                    MsgBox("1～" & Msurf - 1 & "の面番号を指定してください。", MsgBoxStyle.OkOnly, AppName)
                End If
                KeyAscii = 0
                GoTo continue_CHOUSEI_keydown
            End If
            If Msurf - 1 < BubunEndV Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface number.")
                Else
                    MsgBox("1～" & Msurf - 1 & "の面番号を指定してください。", MsgBoxStyle.OkOnly, AppName)
                End If
                KeyAscii = 0
                GoTo continue_CHOUSEI_keydown
            End If
            If BubunEndV <= BubunStartV Then
                If Language = "ENG" Then
                    MsgBox("Invalid surface number.")
                Else
                    MsgBox("開始面番号 < 最終面番号 が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                StartNbr.Focus()
                KeyAscii = 0
                GoTo continue_CHOUSEI_keydown
            End If

            Ctarget.Text = RSet("0.000000", 16)
            odr1.Clear(BeforeOut.BackColor)
            odr2.Clear(AfterOut.BackColor)
            StartNbr.Focus()
            eventArgs.Handled = True
            KeyAscii = 0

            odr1.Dispose()
            odr2.Dispose()
            f.Dispose()
            s.Dispose()
            Exit Sub
        Else
            Call InpInt(StartNbr, 4, temp)
            eventArgs.Handled = True
            KeyAscii = 0
            StartNbr.SelectionStart = StartNbr.TextLength
            StartNbr.SelectAll()
            odr1.Dispose()
            odr2.Dispose()
            f.Dispose()
            s.Dispose()
            Exit Sub
        End If
' Reached only from the validation failures. It blanks the target, paints over both panels and
' reselects the start number.
continue_CHOUSEI_keydown:

        Ctarget.Text = "                "
        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            StartNbr.SelectionStart = StartNbr.TextLength
            StartNbr.SelectAll()
        End If
        odr1.Dispose()
        odr2.Dispose()
        f.Dispose()
        s.Dispose()
    End Sub

    Private Sub StartNbr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StartNbr.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            StartNbr.Text = StartNbr.Tag
            StartNbr.SelectionStart = StartNbr.TextLength
            StartNbr.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box right-aligns the number, resets the target to zero and paints over both
    ''' result panels.
    ''' </summary>
    Private Sub StartNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartNbr.Leave

        Dim odr1, odr2 As Graphics
        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        TempText = ""
        StartNbr.Text = VB6.Format(StartNbr.Text, "@@@@")
        Ctarget.Text = RSet("0.000000", 16)
        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)

    End Sub

    ''' <summary>
    ''' Scales and commits. After the licence and range checks it refuses components that
    ''' CheckReflect reports as nonzero, and components with any solve or pickup setting. It then
    ''' runs BubunOld, the target check and BubunNew, and finally Rewrite, which copies the scaled
    ''' data into the live arrays and the grid.
    ''' </summary>
    Private Sub ExeUpdButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExeUpdButton.Click
        Dim temp As Double
        Dim FileSecur As Object
        If (DLLflag = 0) Then
            FileSecur = Check2DriveSerial()
        Else
            Dim cm As New CheckDrive.Common
            FileSecur = cm.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, _
            TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If
        If (FileSecur < 2) Then
            End
        End If
        If Date.FromOADate(TermLimitV) < DateValue(Now) Then
            If Language = "ENG" Then
                MsgBox("Out of licensed term.", MsgBoxStyle.OkOnly)
            Else
                MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End If
            End
        ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then
            If Language = "ENG" Then
                MsgBox("Out of licensed term.", MsgBoxStyle.OkOnly)
            Else
                MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End If
            End
        End If
        BubunStartV = Val(StartNbr.Text)
        BubunEndV = Val(EndNbr.Text)
        If BubunStartV < 1 Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If

            StartNbr.Focus()
        ElseIf Msurf - 1 < BubunEndV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If

            StartNbr.Focus()
        ElseIf BubunEndV <= BubunStartV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If

            StartNbr.Focus()
        ElseIf CheckReflect(BubunStartV, BubunEndV) <> 0 Then
            If Language = "ENG" Then
                MsgBox("This function is not applied to the component including the reflective surface.", _
                       MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("反射面を含む部分系には適用できません", MsgBoxStyle.OkOnly, AppName)
            End If
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            Dim SpecFlag As Short = 0
            Dim js As Short
            ' A surface with a nonzero iSolvCv or iSolvTh, or with a nonzero PickCoef in column 1
            ' or 2, blocks the scaling. The loop stops at the first such surface.
            For js = CShort(BubunStartV) To CShort(BubunEndV)
                If iSolvCv(js) <> 0 Or iSolvTh(js) <> 0 Then
                    SpecFlag = 1
                    Exit For
                End If
                If PickCoef(js, 1) <> 0 Or PickCoef(js, 2) <> 0 Then
                    SpecFlag = 1
                    Exit For
                End If
            Next
            If SpecFlag <> 0 Then
                Dim messa As String
                If Language = "ENG" Then
                    messa = "This function is not applied to the component including CV-Solve, TH-Solve, CV-Pickup, or TH-Pickup."
                    messa = messa & vbCrLf & "These specifications need to be removed."
                Else
                    messa = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む部分系"
                    messa = messa & vbCrLf & "には適用できません。これらの指定は解除してください。"
                End If
                MsgBox(messa, , AppName)
            Else
                BubunOld()
                temp = BubunFocus * BubunTargetV
                If scaletype = 1 Then
                    If BubunTargetV <= 0 Then

                        If Language = "ENG" Then
                            MsgBox("Scaling value is invalid.", MsgBoxStyle.Exclamation, _
                                   "Data Error")
                        Else
                            MsgBox("スケーリング率が、0か負です。", MsgBoxStyle.Exclamation, "データ入力エラー")
                        End If
                        Ctarget.Focus()
                        Exit Sub
                    End If
                Else
                    If temp <= 0 Then
                        Me.Enabled = False
                        If Language = "ENG" Then
                            MsgBox("Scaling value is invalid.", MsgBoxStyle.Exclamation, _
                                   "Data Error")
                        Else
                            MsgBox("スケーリング値が、0か現在値と異符号です。", MsgBoxStyle.Exclamation, _
                                       "データ入力エラー")
                        End If
                        Me.Enabled = True
                        Ctarget.Focus()
                        Exit Sub
                    End If
                End If
                ' BubunNew must come before Rewrite, because Rewrite reads the scaled values that
                ' BubunNew leaves in CvTemp and ThTemp.
                BubunNew()

                ' The grid is hidden while Rewrite fills its cells and shown again afterwards.
                ' Rewrite may already have closed this form by the time Shuryou gets focus.
                MIVIRO.Lens.Visible = False

                Rewrite()

                MIVIRO.Lens.Visible = True
                Shuryou.Focus()
            End If
        End If
    End Sub

    Private Sub ExeUpdButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ExeUpdButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            ExecButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Shuryou.Focus()
        End If
    End Sub

    Private Sub Ctarget_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ctarget.TextChanged

    End Sub

    Private Sub PreScaleButton_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PreScaleButton.DragDrop

    End Sub

    ''' <summary>
    ''' Up and Down move focus to EndNbr and Ctarget, continuing the chain between the range entries
    ''' and the target entry.
    ''' </summary>
    Private Sub PreScaleButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PreScaleButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            EndNbr.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Ctarget.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Validates the surface range and, if it is valid, resets the target to zero and runs BubunOld
    ''' to show the current values. An invalid range blanks the target and paints over both panels.
    ''' </summary>
    Private Sub PreScaleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreScaleButton.Click
        Dim odr1, odr2 As Graphics
        odr1 = BeforeOut.CreateGraphics
        odr2 = AfterOut.CreateGraphics
        BubunStartV = Val(StartNbr.Text)
        BubunEndV = Val(EndNbr.Text)
        If BubunStartV < 1 Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        ElseIf Msurf - 1 < BubunEndV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        ElseIf BubunEndV <= BubunStartV Then
            If Language = "ENG" Then
                MsgBox("Invalid surface Number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("開始面番号、最終面番号が正しく指定されていません。", MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            Ctarget.Text = RSet("0.000000", 16)
            odr1.Clear(BeforeOut.BackColor)
            odr2.Clear(AfterOut.BackColor)
            BubunOld()
            Exit Sub
        End If
        Ctarget.Text = "                "

        odr1.Clear(BeforeOut.BackColor)
        odr2.Clear(AfterOut.BackColor)
    End Sub
    ''' <summary>
    ''' &amp;H70 is the Windows virtual-key code for F1. The first call, with flag 0, presses it and
    ''' the second, with flag 2, releases it, so the form responds as if F1 were pressed and
    ''' HelpProvider1 opens the help file set in Load.
    ''' </summary>
    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        KeybdEvent(&H70, 0, 0, 0)
        KeybdEvent(&H70, 0, 2, 0)
    End Sub

    Private Sub HelpButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            Shuryou.Focus()
        End If
    End Sub
End Class
