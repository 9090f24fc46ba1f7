' Builds the chief-ray report for this form as one text block and draws it on the form.
' ChiefRayClip reads shared analysis state (surface thicknesses, ComAnalysis, DEFINI, image
' heights, field sags, distortion) and formats it into a string. It puts together an optional
' image-position line, a focus-shift line, a title and the text of ChiefRayClip1, then, for a
' non-principal wave with developer mode or DispChiefOpd on, adds a one-row table. ChiefRayOut
' only fetches that string and paints it.
Imports CheckDrive.UDrive
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class Rout
    Inherits System.Windows.Forms.Form
    Private Function ChiefRayClip() As String
        Dim stemp As String
        Dim p As Double
        Dim ss, ss1 As String
        '     一次データの表示（文字による設定）
        Dim currentWaveTemp As Short = CurrentWave

        ChiefRayClip = "" '20151212

        ss = ""
        ' The image-position line appears only in developer mode or when DispBfPos is 1; it shows
        ' the thicknesses of the surface before Msurf and of Msurf itself.
        If DevelopMode = 1 Or DispBfPos = 1 Then
            If (Language = "ENG") Then
                If (RayInterFace = 0) Then
                    ss += "Image Position："
                Else
                    ss += "Image Position："
                End If
            Else
                If (RayInterFace = 0) Then
                    ss += "評価像面位置："
                Else
                    ss += "基準像面位置："
                End If
            End If
            ' A non-negative second thickness needs an explicit "+", while a negative one carries
            ' its own minus sign from the format, e.g. 10 and -0.5 print as "10.000-0.500".
            If TH(Msurf) >= 0 Then
                ss += "TH(" & CStr(Msurf - 1) & ")+TH(" & CStr(Msurf) & ") = " & VB6.Format(TH(Msurf - 1), "0.000") + "+" + VB6.Format(TH(Msurf), "0.000")
            Else
                ss += "TH(" & CStr(Msurf - 1) & ")+TH(" & CStr(Msurf) & ")=" & VB6.Format(TH(Msurf - 1), "0.000") + VB6.Format(TH(Msurf), "0.000")
            End If
            ' With RayInterFace 0 no focus-shift line follows, so a blank line is added here as
            ' the separator; otherwise the focus-shift block supplies it.
            If (RayInterFace = 0) Then
                ss += vbCrLf + vbCrLf
            Else
                ss += vbCrLf
            End If
        End If
        If RayInterFace <> 0 Then
            p = ComAnalysis.DefocusZ
            ' Zero is kept as fixed point so it does not reach the scientific branch through the
            ' <= 0.001 test; for example 0.0005 prints as "5.000E-04" and 2.5 as "2.500".
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000")
            ElseIf (Math.Abs(p) >= 1000 Or Math.Abs(p) <= 0.001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000")
            End If
            If (Language = "ENG") Then
                ss += "Focus Shift =" & stemp + vbCrLf + vbCrLf
            Else
                ss += "デフォーカス量＝" & stemp + vbCrLf + vbCrLf
            End If
        End If

        If (Language = "ENG") Then
            ss += "Chief Ray" & vbCrLf
        Else
            ss += "主光線特性" & vbCrLf
        End If
        '        主波長（基本・望遠・広角）での主光線位置
        If CurrentWave = 1 Then
            ' For the principal wave the result is just the header lines plus ChiefRayClip1's
            ' text.
            ss += ChiefRayClip1()
            ChiefRayClip = ss
        Else
            ss += ChiefRayClip1()
            ChiefRayClip = ss
            ' Beyond this point only developer mode or DispChiefOpd adds anything, so the result
            ' is assigned just before the possible exit. Callers then get the header plus
            ' ChiefRayClip1's text alone. The wave saved on entry is restored first, on both
            ' paths, so the WaveLen lookup below and the caller get that wave, whatever
            ' ChiefRayClip1 left in CurrentWave.
            CurrentWave = currentWaveTemp
            If DevelopMode <> 1 And DispChiefOpd <> 1 Then Exit Function
            ss += vbCrLf

            If (Language = "ENG") Then
                ss += "    Wave"
            Else
                ss += "    波長"
            End If

            ' TH(0) of 1e8 or more is treated as an object at infinity, so the field column is
            ' labelled in degrees; a finite object distance gives object height in mm.
            If (Language = "ENG") Then
                If ComAnalysis.RayAiming = 1 And TH(0) >= 100000000.0# Then
                    ss += "      Frac Field(Deg)"
                Else
                    If (TH(0) <= 100000000.0#) Then
                        ss += "          Frac Field(mm)"
                    Else
                        ss += "         Frac Field(Deg)"
                    End If
                End If
            Else
                If ComAnalysis.RayAiming = 1 And TH(0) >= 100000000.0# Then
                    ss += "     　 Y視野角比(度)"
                Else
                    If (TH(0) <= 100000000.0#) Then
                        ss += "    Y物体高比(物体高 mm)"
                    Else
                        ss += "    Y物体高比(視野角 °)"
                    End If
                End If
            End If
            If (Language = "ENG") Then
                ss += "  Y Img Height"
                ss += "  X Img Height"
                ss += "   Y Field Sag"
                ss += "   X Field Sag"
                ss += "   %Distortion"
                If DevelopMode = 1 Or DispChiefOpd = 1 Then
                    ss += " Img Ref Sph R"
                    ss += "  EntP Y-Shift"
                End If
            Else
                ss += "         Y像高"
                ss += "         X像高"
                ss += "     Y像面湾曲"
                ss += "     X像面湾曲"
                ss += "     %歪曲収差"
                If DevelopMode = 1 Or DispChiefOpd = 1 Then
                    ss += " 像側参照球面R"
                    ss += " 入射瞳Yシフト"
                End If
            End If
            ss += vbCrLf

            ' The wavelength is looked up with the wave restored above.
            p = WaveLen(CurrentWave)

            If (p = 0.0#) Then
                ss1 = VB6.Format(p, "0.00000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                ss1 = VB6.Format(p, "0.00E+00")
            Else
                ss1 = VB6.Format(p, "0.00000")
            End If
            ' The @ placeholders right-align the number in an 8-character field, so "0.55000"
            ' becomes " 0.55000" and the columns stay under the header.
            ss1 = VB6.Format(ss1, "@@@@@@@@")
            ss += ss1
            p = DEFINI.RayObjYV
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000")
            ElseIf (Math.Abs(p) >= 10 Or Math.Abs(p) <= 0.01) Then
                stemp = VB6.Format(p, "0.00E+00")
            Else
                stemp = VB6.Format(p, "0.000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@")
            ss += stemp
            ' For a finite object, the field value is the fraction RayObjYV times SCY0. For an
            ' infinite object with ray aiming, the angle FANG is scaled linearly. Without ray
            ' aiming, the fraction is applied to the tangent instead: FANG 20° and fraction 0.5
            ' give atan(0.5·tan 20°) ≈ 10.31°.
            p = SCY0 * DEFINI.RayObjYV
            If ComAnalysis.RayAiming = 1 And TH(0) >= 100000000.0# Then
                p = ComAnalysis.FANG * DEFINI.RayObjYV
            ElseIf (TH(0) >= 100000000.0#) Then
                p = Math.Atan(DEFINI.RayObjYV * Math.Tan(ComAnalysis.FANG / 180.0# * Pi))
                p = p * 180 / Pi
            End If
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.00000")
            ElseIf (Math.Abs(p) >= 100 Or Math.Abs(p) <= 0.001) Then
                stemp = VB6.Format(p, "0.00000E+00")
            Else
                stemp = VB6.Format(p, "0.00000")
            End If
            ' With ray aiming at infinity the bracketed field uses a 10-character width, otherwise
            ' 13, matching the different header label widths.
            If ComAnalysis.RayAiming = 1 And TH(0) >= 100000000.0# Then
                stemp = VB6.Format(stemp, "@@@@@@@@@@")
                ss += "(" + stemp + ")"
            Else
                stemp = VB6.Format(stemp, "@@@@@@@@@@@@@")
                ss += "(" + stemp + ")"
            End If
            ' Image heights, field sags and distortion share one rule: fixed point with six
            ' decimals, scientific outside 0.0001 to 10000, right-aligned in 14 characters.
            p = yIMG
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
            ss += stemp
            p = xIMG
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
            ss += stemp
            p = TFS
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
            ss += stemp
            p = SFS
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
            ss += stemp
            p = DIST
            If (p = 0.0#) Then
                stemp = VB6.Format(p, "0.000000")
            ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                stemp = VB6.Format(p, "0.000E+00")
            Else
                stemp = VB6.Format(p, "0.000000")
            End If
            stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
            ss += stemp
            ' These two columns are printed only under the same condition as their header labels,
            ' so rows and headers stay aligned.
            If DevelopMode = 1 Or DispChiefOpd = 1 Then
                ' IRefSphereImgPos 2 prints INF instead of a radius, padded to the same
                ' 14-character width.
                If IRefSphereImgPos = 2 Then
                    stemp = "         INF  "
                Else
                    p = SphereImR
                    If (p = 0.0#) Then
                        stemp = VB6.Format(p, "0.000000")
                    ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                        stemp = VB6.Format(p, "0.000E+00")
                    Else
                        stemp = VB6.Format(p, "0.000000")
                    End If
                    stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
                End If
                ss += stemp
                p = PlaneYeCt
                If (p = 0.0#) Then
                    stemp = VB6.Format(p, "0.000000")
                ElseIf (Math.Abs(p) >= 10000.0# Or Math.Abs(p) <= 0.0001) Then
                    stemp = VB6.Format(p, "0.000E+00")
                Else
                    stemp = VB6.Format(p, "0.000000")
                End If
                stemp = VB6.Format(stemp, "@@@@@@@@@@@@@@")
                ss += stemp
            End If

            ss += vbCrLf
            ' Full-width and ASCII spaces indent the distortion note under the table.
            ss = ss + "　　　　　　　　　　　　　                   　　　　　"
            If (Language = "ENG") Then
                If (CurrentWave <> 1) Then
                    ss += "(%Distortion is based on paraxial height of principal wavelength)"
                End If
            Else
                If (CurrentWave <> 1) Then
                    ss += "(%歪曲収差は主波長の近軸像高基準です)"
                End If
            End If
            ChiefRayClip = ss
        End If

    End Function

    Private Sub ChiefRayOut()

        ' ChiefRayOut draws the whole report with a single DrawString call, so line breaks come
        ' only from the vbCrLf pairs in the text.
        Dim ss As String
        ss = ""
        ' starty1 and TN are never assigned, so they keep their default of zero and the text is
        ' drawn at the form's top-left corner.
        Dim startx, starty, starty1 As Single
        Dim TN As Double
        Dim G As Graphics
        ' Text drawn through CreateGraphics is not kept by the form, so a later repaint can clear
        ' it unless this method runs again.
        G = Me.CreateGraphics()
        Dim DMincho10 As Font
        DMincho10 = New Font("ＭＳ 明朝", 10.0!, FontStyle.Regular)
        Dim SolidBrush1 As New SolidBrush(Color.Black)
        Dim SizeF1 As New SizeF

        ss = ChiefRayClip()
        starty = starty1
        startx = 0.0
        starty = starty + TN * 1.1#
        G.DrawString(ss, DMincho10, System.Drawing.Brushes.Black, startx, starty)
        ' The font and graphics hold GDI resources, so they are released as soon as the single
        ' draw call is done.
        SolidBrush1.Dispose()
        DMincho10.Dispose()
        G.Dispose()
    End Sub
    Private Sub DispOneForm1(ByRef Object1 As Form, ByRef Moji As Object, ByRef startx As Object, ByRef cont As Object)

    End Sub
End Class
