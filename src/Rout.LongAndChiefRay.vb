' Two routines of the Rout form that turn lens analysis state into text. LongOut resets and sizes
' the DrawP picture, hands the lens header text to LongClip and then draws it. ChiefRayClip1
' builds a chief-ray table of one header line and one data row for the first wavelength, reading
' shared values such as WaveLen, RayObjYV, Th, FANG and the image results. Language selects
' English or Japanese labels. Each number gets a fixed or exponent pattern and is then
' right-aligned with an "@" mask, so its width matches its header column.
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

    Private Sub LongOut()
        Dim OS As String
        Dim winW As Double
        Dim winH As Double
        Dim winLen As Double
        Dim Gr_ As Graphics = AutoRedraw(DrawP)
        Dim F1 As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Bf As Drawing.SolidBrush = New SolidBrush(Color.Black)
        Dim SS As New SizeF

        ' Any error jumps to ErrExit, which only restores the cursor, so a failure leaves the
        ' picture partly drawn and shows no message.
        On Error GoTo ErrExit

        Cursor.Current = Cursors.WaitCursor
        ' Position and a default size are reset before clearing, so the picture never keeps a
        ' height grown by an earlier call.
        DrawP.Top = 0
        DrawP.Left = 0
        DrawP.Width = 2000
        DrawP.Height = 3000
        Gr_.Clear(Color.White)

        If Language = "ENG" Then
            Me.Text = "Field Analysis"
        Else
            Me.Text = "縦収差"
        End If

        MnuGraph.Visible = False
        OS = vbCrLf & LensHeadder & vbCrLf

        SS = Gr_.MeasureString(OS, F1)
        Dim X As Single, Y As Single
        Dim WW As Double = SS.Width
        ' winH is the measured height of the whole header string, blank lines included, not of a
        ' single line.
        winH = SS.Height

        X = 0
        Y = winH * 1.1 * 2
        winW = Y + winH * 1.1
        ' Worked example: winH = 100 gives Y = 220 and winW = 330; with Nwave = 2 and PLObjNbr =
        ' 3, winLen = 330 × 3 × 3 × 1.5 = 4455.
        winLen = winW * (Nwave + 1) * PLObjNbr * 1.5
        ' The picture only grows past the 3000 default and is never made smaller here.
        If winLen >= DrawP.Height Then
            DrawP.Height = CInt(winLen)
        End If
        Call LongClip(OS, 1)

        X = 0
        ' The text is drawn half a text-height below the top-left corner.
        Y = winH * 0.5

        Gr_.DrawString(OS, F1, Brushes.Black, X, Y)

        Cursor.Current = Cursors.Default
        Exit Sub
ErrExit:
        Cursor.Current = Cursors.Default
    End Sub


    Private Function ChiefRayClip1() As String
        Dim OS As String
        Dim OS1 As String
        Dim SI As Double
        ' Sets the shared CurrentWave to 1 as a side effect, so the row always reports the first
        ' wavelength.
        CurrentWave = 1
        OS = ""
        ChiefRayClip1 = ""
        If Language = "ENG" Then
            OS &= "    Wave"
        Else
            OS &= "    波長"
        End If

        If Language = "ENG" Then
            ' A Th(0) of at least 1.0E+08 is taken as an object at infinity, so the field is
            ' labelled as an angle. At exactly 1.0E+08 with RayAiming not 1, the mm label is
            ' chosen.
            If RayAiming = 1 And Th(0) >= 1.0E+08 Then
                OS &= "      Frac Field(Deg)"
            Else
                If Th(0) <= 1.0E+08 Then
                    OS &= "          Frac Field(mm)"
                Else
                    OS &= "         Frac Field(deg)"
                End If

            End If
        Else
            If RayAiming = 1 And Th(0) >= 1.0E+08 Then
                OS &= "     　 Y視野角比(度)"
            Else
                If Th(0) <= 1.0E+08 Then
                    OS &= "    Y物体高比(物体高 mm)"
                Else
                    OS &= "    Y物体高比(視野角 °)"
                End If
            End If
        End If
        If Language = "ENG" Then
            OS &= "  Img Height Y"
            OS &= "  Img Height X"
            OS &= "   Field Sag Y"
            OS &= "   Field Sag X"
            OS &= "   %Distortion"
            ' The two extra columns appear only in this mode, and the data row adds them under the
            ' same test further down.
            If DevelopMode = 1 Or DispChiefOpd = 1 Then
                OS &= " Ref Sph Image"
                OS &= "  EntP Y Shift"
            End If
        Else
            OS &= "         Y像高"
            OS &= "         X像高"
            OS &= "     Y像面湾曲"
            OS &= "     X像面湾曲"
            OS &= "     %歪曲収差"
            If DevelopMode = 1 Or DispChiefOpd = 1 Then
                OS &= " 像側参照球面R"
                OS &= " 入射瞳Yシフト"
            End If
        End If
        OS &= vbCrLf

        SI = WaveLen(CurrentWave)
        ' Zero prints plainly, and magnitudes of at least 10000 or at most 0.0001 use exponent
        ' form. For example, 0.00005 gives "5.00E-05" and 0.58756 gives "0.58756". The result is
        ' then right-aligned in 8 characters.
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.00000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.00E+00")
        Else
            OS1 = VB6.Format(SI, "0.00000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@")
        OS &= OS1

        SI = RayObjYV
        If SI = 0.0# Then
            OS1 = VB6.Format(SI, "0.000")
        ElseIf Abs(SI) >= 10.0# Or Abs(SI) <= 0.01 Then
            OS1 = VB6.Format(SI, "0.00E+00")
        Else
            OS1 = VB6.Format(SI, "0.000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@")
        OS &= OS1

        ' By default the field value is the object height SCY0 scaled by the fraction. For an
        ' infinite object with RayAiming = 1 it is FANG scaled linearly. Otherwise, for an
        ' infinite object, it is the angle whose tangent is the fraction times tan(FANG). For
        ' example, FANG = 20 and fraction 0.5 give atan(0.182), about 10.31 degrees, not 10.
        SI = SCY0 * RayObjYV

        If RayAiming = 1 And Th(0) >= 1.0E+08 Then
            SI = FANG * RayObjYV
        ElseIf Th(0) >= 1.0E+08 Then
            SI = Atan(RayObjYV * Tan(FANG / 180 * Pi))
            SI = SI * 180 / Pi
        End If

        If SI = 0.0# Then
            OS1 = VB6.Format(SI, "0.00000")
        ElseIf Abs(SI) >= 100.0# Or Abs(SI) <= 0.001 Then
            OS1 = VB6.Format(SI, "0.00000E+00")
        Else
            OS1 = VB6.Format(SI, "0.00000")
        End If
        ' The width inside the parentheses is 10 or 13, matching the header label used for the
        ' same case.
        If RayAiming = 1 And Th(0) >= 1.0E+08 Then
            OS1 = VB6.Format(OS1, "@@@@@@@@@@")
            OS &= "(" & OS1 & ")"
        Else
            OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@")
            OS &= "(" & OS1 & ")"
        End If

        ' Image heights, field sags and distortion share one rule: six decimals, exponent form
        ' outside 0.0001 to 10000, right-aligned in 14 characters.
        SI = yIMG1
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.000000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.000E+00")
        Else
            OS1 = VB6.Format(SI, "0.000000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
        OS &= OS1


        SI = xIMG1
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.000000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.000E+00")
        Else
            OS1 = VB6.Format(SI, "0.000000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
        OS &= OS1
        SI = TFS1
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.000000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.000E+00")
        Else
            OS1 = VB6.Format(SI, "0.000000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
        OS &= OS1

        SI = SFS1
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.000000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.000E+00")
        Else
            OS1 = VB6.Format(SI, "0.000000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
        OS &= OS1

        SI = DIST1
        If SI = 0 Then
            OS1 = VB6.Format(SI, "0.000000")
        ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
            OS1 = VB6.Format(SI, "0.000E+00")
        Else
            OS1 = VB6.Format(SI, "0.000000")
        End If
        OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
        OS &= OS1
        If DevelopMode = 1 Or DispChiefOpd = 1 Then
            ' A setting of 2 prints INF instead of a radius; the literal is already 14 characters,
            ' so it needs no alignment.
            If IRefSphereImgPos = 2 Then
                OS1 = "         INF  "
            Else
                SI = SphereImR1
                If SI = 0 Then
                    OS1 = VB6.Format(SI, "0.000000")
                ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
                    OS1 = VB6.Format(SI, "0.000E+00")
                Else
                    OS1 = VB6.Format(SI, "0.000000")
                End If
                OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
            End If
            OS &= OS1
            SI = PlaneYeCt1
            If SI = 0 Then
                OS1 = VB6.Format(SI, "0.000000")
            ElseIf Abs(SI) >= 10000 Or Abs(SI) <= 0.0001 Then
                OS1 = VB6.Format(SI, "0.000E+00")
            Else
                OS1 = VB6.Format(SI, "0.000000")
            End If
            OS1 = VB6.Format(OS1, "@@@@@@@@@@@@@@")
            OS &= OS1
        End If

        ' The header and data row are returned together as one string, ending without a trailing
        ' line break.
        ChiefRayClip1 = OS
    End Function

End Class
