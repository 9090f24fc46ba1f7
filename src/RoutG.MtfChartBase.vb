' Draws the empty frame and text of an MTF chart on the form. The frame has a contrast axis from 0
' to 1 and a frequency axis that runs from the first to the last ComAnalysis.MtfFrequency entry.
' The text includes a header block, a defocus line, a wavelength and weight list, tick marks, tick
' labels and axis titles. All drawing goes to a Graphics from CreateGraphics, so a repaint of the
' form erases it. Inputs come from the shared ComAnalysis and DEFINI state. The method also writes
' the chart origin, data ranges and pixel scales back into DEFINI, so those values remain after
' the call. Text is laid out with a running y position that moves down by one measured text height
' per line, and the labels are in English when Language is "ENG" and in Japanese otherwise.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its only result is what it draws, plus the DEFINI
    ''' axis fields it sets. RayInterFace decides most of the layout: 7 selects a table of up to
    ''' five fields, and 4, 6 and 61 change the title of the contrast axis.
    ''' </summary>
    Private Sub PlotGMTFbase()

        Dim i, ii, j, NBRw1 As Short
        Dim XX, X_PX, Y_PX, PAGX, PAGY, CX, setX, setY, dX, dY, dX_max, dX_min, dY_max, dY_min As Double
        Dim DSTR As String

        Dim Memo2X, Memo2Y, MMX, MMY, MOX1, MOX2, MOY1, MOY2 As Double
        Dim TmpDEF, MemoX As String
        Dim MemoY, LminX, Pi_min, Yim_min As Double
        Dim PXaxisX, PXaxisY, PXaxisX2, PXaxisY2 As Single

        Dim dYL As Double
        Dim TOA0 As Double
        Dim FF As Double ' FF: dummy variable for SCY0 & SCY for ray aming =0 or prarxial
        Dim wmin, NNN As Double
        Dim DRAW_X, DRAW_Y As Double
        Dim SCALE As Double
        Dim NN As Short
        Dim XPmin, XPmax, PYmin, PYmax As Single
        Dim PX As Single
        Dim PY As Single
        Dim XXp As Single
        Dim YYp As Single

        Dim s As String
        Dim stext As String
        Dim sizeX3 As Double
        Dim sizeY3 As Double
        Dim yy As Double
        Dim u As Double
        Dim xp3 As Single
        Dim yp3 As Single
        Dim strng3 As String
        Dim lenx3 As Double
        Dim leny3 As Double
        Dim Ncrv As Short
        Dim Nrdc As Short
        Dim mmll As Short
        Dim mmnn As Short
        Dim xa As Double
        Dim ya As Double
        Dim dx1 As Double
        Dim dy1 As Double
        Dim X As Double
        Dim y As Double
        Dim NNmx As Short
        Dim hh As Double
        Dim xb As Double
        Dim yb As Double
        Dim ss As Short
        Dim LL As Short
        Dim F0 As Double
        Dim lenx6 As Double
        Dim leny6 As Double
        Dim xp1 As Single
        Dim yp1 As Single
        Dim xp2 As Single
        Dim yp2 As Single
        Dim ymax As Double
        Dim ymin As Double
        Dim yscale As Double
        Dim sizeY1 As Double
        Dim w As Double
        Dim TmpN() As Single
        Dim graX2(,) As Single
        Dim Nmax() As Short
        Dim xp_max() As Single
        Dim graY2(,) As Single
        Dim nmax2() As Short
        Dim yp_max() As Single
        Dim NfftONOFF As Short
        Dim mmax As Short
        Dim Nmin As Short
        Dim GminX, XminX, xp_min, YminX, xp_minY, yp_minY, Yim_max, xp_maxY, yp_maxY As Double
        Dim data As String
        Dim XC, YC As Double
        Dim PL1mgnX As String
        Dim ML1VAL As Double
        Dim L1VAL As Double
        Dim PL2mgnX As String
        Dim ML2VAL As Double
        Dim L2VAL As Double

        ' The graphics object, font and brush made here are disposed at the end of the method, so
        ' any early exit added above that point would have to dispose them too.
        Dim g As Graphics = Me.CreateGraphics
        Dim MyFont As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

        Dim Brush As New SolidBrush(Color.Black)
        Dim size As New SizeF
        ' When SPDwaveNbr is 0, the wavelength list further down shows entries 1 to DEFINI.Nwave.
        ' Otherwise it shows only entry 1. The variable i keeps this start index until the
        ' wavelength loop has run, and after that it is reused as the tick counter.
        If ComAnalysis.SPDwaveNbr = 0 Then ' NBRofWaveGen
            i = 1
            NBRw1 = DEFINI.Nwave
        Else
            i = 1
            NBRw1 = 1
        End If

        j = 0
        ' OutP takes the size of the client area, and both scales below are measured against it.
        ' The origin, by contrast, uses the outer form size, Me.Width and Me.Height.
        OutP.Width = Me.ClientRectangle.Width
        OutP.Height = Me.ClientRectangle.Height
        ' The origin sits 10% in from the left and 83% down the form. For example, a form 1000 by
        ' 600 puts it at x 100 and y 498.
        DEFINI.as_xzero = Me.Width * 0.1
        DEFINI.as_yzero = Me.Height * 0.83
        DEFINI.as_xdmin = ComAnalysis.MtfFrequency(0)
        DEFINI.as_xdmax = ComAnalysis.MtfFrequency(ComAnalysis.MTFstepNbr)
        DEFINI.as_ydmin = 0.0#
        DEFINI.as_ydmax = 1.0#
        DEFINI.as_xsca = 0
        ' If every frequency is equal, the span is 0 and the scale stays 0, so any frequency maps
        ' to as_xzero instead of dividing by zero. With OutP 1000 wide and frequencies 0 to 100,
        ' the scale is 1000 × 0.7 / 100 = 7 pixels per unit, which makes an axis 700 pixels long.
        If DEFINI.as_xdmax - DEFINI.as_xdmin <> 0 Then
            DEFINI.as_xsca = OutP.Width * 0.7 / (DEFINI.as_xdmax - DEFINI.as_xdmin)
        End If
        DEFINI.as_ysca = 0
        If DEFINI.as_ydmax - DEFINI.as_ydmin <> 0 Then
            ' The contrast range is fixed at 0 to 1, so the scale is half the output height. A
            ' height of 600 gives 300 pixels for a contrast of 1.
            DEFINI.as_ysca = OutP.Height * 0.5 / (DEFINI.as_ydmax - DEFINI.as_ydmin)
        End If

        g.Clear(Color.White)
        Dim buttomlX, buttomlY, toplX, toplY As Single

        ' Screen y grows downward, so data y is subtracted from as_yzero, while data x is added to
        ' as_xzero.
        buttomlX = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
        buttomlY = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
        toplX = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
        toplY = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

        buttomlX = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
        buttomlY = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
        toplX = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
        toplY = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)
        buttomlX = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
        buttomlY = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
        toplX = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
        toplY = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

        buttomlX = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
        buttomlY = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
        toplX = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
        toplY = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

        ' These are the frame corners in pixels. MOY1 is the bottom, at contrast 0 (equal to
        ' as_yzero because as_ydmin is 0), and MOY2 is the top, at contrast 1. MOX1 and MOX2 are
        ' the first and last frequency. Every tick and label after this point is placed from these
        ' four values.
        MOY1 = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
        MOY2 = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
        MOX1 = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
        MOX2 = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
        ' This second Clear erases the four border lines drawn just above. Only the left and
        ' bottom axes drawn next remain on screen.
        g.Clear(Color.White)
        buttomlX = DEFINI.as_xzero
        buttomlY = MOY1
        toplX = DEFINI.as_xzero
        toplY = MOY2
        ' The vertical axis is drawn at as_xzero, not at MOX1, so it meets the bottom axis at the
        ' corner only when the first frequency is 0.
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)
        buttomlX = MOX1
        buttomlY = DEFINI.as_yzero
        toplX = MOX2
        toplY = DEFINI.as_yzero
        g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

        ' Only the first 60 characters of the lens header are shown. The line starts half a text
        ' height from the left and two text heights from the top. Later lines stack below it using
        ' the leny3 measured here.
        DSTR = Mid(DEFINI.LensHeadder, 1, 60)
        size = g.MeasureString(DSTR, MyFont)
        lenx3 = size.Width
        leny3 = size.Height
        xp1 = CSng(leny3 * 0.5)
        yp1 = CSng(leny3 * 0.5 + leny3 * 1.5)
        g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)

        ' For any RayInterFace other than 7, the header describes a single field. For 7, it
        ' becomes a table with one column for each distinct field in MTFObj.
        If ComAnalysis.RayInterFace <> 7 Then
            XX = DEFINI.RayObjYV
            ' Numbers in the header follow one rule. Zero prints as 0.000. A magnitude of 1000 or
            ' more, or of 0.001 or less, prints in exponent form, so 0.0005 becomes 5.000E-04.
            ' Everything else gets three decimals, so 12.3456 becomes 12.346.
            If XX = 0 Then
                DSTR = VB6.Format(XX, "0.000")
            ElseIf (System.Math.Abs(XX) >= 1000 Or System.Math.Abs(XX) <= 0.001) Then
                DSTR = VB6.Format(XX, "0.000E+00")
            Else
                DSTR = VB6.Format(XX, "0.000")
            End If
            size = g.MeasureString(DSTR, MyFont)
            lenx6 = size.Width
            leny3 = size.Height
            ' When the first thickness has a magnitude of 1e8 or more, the field is labelled with
            ' angles in degrees. With RayAiming 1 the angle is the fraction multiplied by FANG, so
            ' a fraction of 0.5 with FANG 20 shows 10.000deg.
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                If ComAnalysis.Language = "ENG" Then
                    DSTR = "Field Angle Fraction = " & DSTR & "(" & VB6.Format(ComAnalysis.FANG * XX, "0.000") & "deg)"
                Else
                    DSTR = "半画角比率＝" & DSTR & "(" & VB6.Format(ComAnalysis.FANG * XX, "0.000") & "度)"
                End If
            Else
                ' Otherwise the field is shown as SCY0 times the fraction, in mm. When the first
                ' thickness is 1e8 or more, that value is replaced by atan(fraction × tan FANG) in
                ' degrees. A fraction of 0.5 with FANG 20 gives atan(0.182), which is about 10.314
                ' deg.
                XC = ComAnalysis.SCY0 * DEFINI.RayObjYV

                If Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    XC = Math.Atan(DEFINI.RayObjYV * Math.Tan(ComAnalysis.FANG / 180 * LibSpline.Pi()))
                    XC = XC * 180.0# / LibSpline.Pi()
                End If
                If XC = 0 Then
                    data = VB6.Format(XC, "0.000")
                ElseIf (Math.Abs(XC) >= 1000 Or Math.Abs(XC) <= 0.001) Then
                    data = VB6.Format(XC, "0.000E+00")
                Else
                    data = VB6.Format(XC, "0.000")
                End If
                If ComAnalysis.Language = "ENG" Then
                    If Math.Abs(DEFINI.Th(0)) < 1.0E+8 Then
                        DSTR = "Object Height Fraction = " & DSTR & "(" & data & "mm)"
                    Else
                        DSTR = "Object Height Fraction = " & DSTR & "(" & data & "deg)"
                    End If
                Else
                    If Math.Abs(DEFINI.Th(0)) < 1.0E+8 Then
                        DSTR = "物体高比率＝" & DSTR & "(" & data & "mm)"
                    Else
                        DSTR = "物体高比率＝" & DSTR & "(" & data & "度)"
                    End If
                End If
            End If  'DEFINI.RayObjYV
            ' Moves down one line so the field label sits under the lens header.
            yp1 = CSng(yp1 + leny3)


            xp1 = CSng(leny3 * 0.5)
            g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
            ' ChiefMemory(1) is printed as the image height, using the same number format as the
            ' field value.
            XX = DEFINI.ChiefMemory(1)
            If XX = 0 Then
                data = VB6.Format(XX, "0.000")
            ElseIf (Math.Abs(XX) >= 1000 Or Math.Abs(XX) <= 0.001) Then
                data = VB6.Format(XX, "0.000E+00")
            Else
                data = VB6.Format(XX, "0.000")
            End If
            ' For RayInterFace 6 or 61, and only when DevelopMode is 1 or DispRefSPH is 1, the
            ' image-space reference sphere radius is added to the line. It prints as INF when
            ' IRefSphereImgPos is 2, and otherwise as the absolute value of SphereImR in exponent
            ' form.
            If ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then
                If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispRefSPH = 1 Then
                    If ComAnalysis.Language = "ENG" Then
                        If ComAnalysis.IRefSphereImgPos = 2 Then
                            data = data & " (Reference Sphere Radius at image space = INF)"
                        Else
                            YC = Math.Abs(ComAnalysis.SphereImR)
                            data = data & " (Reference Sphere Radius at image space = " & VB6.Format(YC, "0.000E+00") & ")"
                        End If
                    Else
                        If ComAnalysis.IRefSphereImgPos = 2 Then
                            data = data & " (像側参照球面R = INF)"
                        Else
                            YC = Math.Abs(ComAnalysis.SphereImR)
                            data = data & " (像側参照球面R = " & VB6.Format(YC, "0.000E+00") & ")"
                        End If
                    End If
                End If
            End If
            DSTR = DSTR & data & vbNewLine
            yp1 = CSng(yp1 + leny3)
            xp1 = CSng(leny3 * 0.5)
            If ComAnalysis.Language = "ENG" Then
                DSTR = "Image Height = " & data
            Else
                DSTR = "像高＝" & data
            End If
            size = g.MeasureString(DSTR, MyFont)
            lenx6 = size.Width
            leny3 = size.Height
            g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
        Else
            ' In table mode, yp3 keeps the y position of the header line so the columns can start
            ' level with the first row label. yp2, half a text height, serves as the left margin
            ' and as the base x of the columns.
            yp3 = yp1
            yp2 = CSng(leny3 * 0.5)
            If ComAnalysis.Language = "ENG" Then
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = "Frac Obj Field"
                Else
                    DSTR = "Frac Obj Field"
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = "Obj Ang (deg)"
                ElseIf ComAnalysis.RayAiming <> 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = "Obj Ang (deg)"
                Else
                    DSTR = " Obj Ht (mm)"
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                DSTR = " Img Ht (mm)"
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)

                ' The D/G row shows its label only in develop or diagnostic display modes. In
                ' other modes it prints blanks so the following lines stay on the same rows.
                If ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1 Then
                    DSTR = "D/G Select"
                Else
                    DSTR = "          "  'the blank line for "no display" a line
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                ' The width of this row label is kept in lenx6 and used as the column pitch of the
                ' table below.
                DSTR = " Field deg"
                size = g.MeasureString(DSTR, MyFont)
                lenx6 = size.Width
            Else
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = "半画角比率"
                Else
                    DSTR = "物体高比率"
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = " 半画角deg"
                ElseIf ComAnalysis.RayAiming <> 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    DSTR = " 半画角deg"
                Else
                    DSTR = "  物体高mm"
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                DSTR = "    像高mm"
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                If ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1 Then
                    DSTR = "　 選択D/G"
                Else
                    DSTR = "          "  'the blank line for "no display" a line
                End If
                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(leny3 * 0.5)
                g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
                DSTR = " 半画角deg"
                size = g.MeasureString(DSTR, MyFont)
                lenx6 = size.Width
            End If

            ' Up to five field slots are checked. A slot whose value equals an earlier slot jumps
            ' to SKiPX, so NN counts only distinct fields and the columns stay packed to the left.
            ' For example, MTFObj values 0, 0.5, 0.5, 0.7 and 1 give four columns, from slots 1,
            ' 2, 4 and 5. Colour is tied to the slot, so slot 4 is still DarkOrange.
            NN = 0
            For ss = 1 To 5

                If ss > 1 Then
                    For LL = 1 To ss - 1
                        If ComAnalysis.MTFObj(ss) = ComAnalysis.MTFObj(LL) Then GoTo SKiPX
                    Next LL
                End If
                NN = NN + 1

                XX = ComAnalysis.MTFObj(ss)
                If XX = 0 Then
                    DSTR = VB6.Format(XX, "0.000")
                ElseIf (Math.Abs(XX) >= 1000 Or Math.Abs(XX) <= 0.001) Then
                    DSTR = VB6.Format(XX, "0.000E+00")
                Else
                    DSTR = VB6.Format(XX, "0.000")
                End If
                ' RSet right-aligns the text in an 11-character field, which lines the numbers up
                ' inside each column.
                DSTR = RSet(DSTR, 11)
                yp1 = CSng(yp3 + leny3)
                ' Each column sits at yp2 + lenx6 + (NN − 1) × 5/6 × lenx6. With lenx6 at 60, the
                ' columns start at yp2 + 60, yp2 + 110 and yp2 + 160.
                xp1 = CSng(yp2 + lenx6 + (NN - 1) * lenx6 * 10 / 12)
                Select Case ss
                    Case 1 : g.DrawString(DSTR, MyFont, Brushes.DarkBlue, xp1, yp1)
                    Case 2 : g.DrawString(DSTR, MyFont, Brushes.DarkMagenta, xp1, yp1)
                    Case 3 : g.DrawString(DSTR, MyFont, Brushes.DarkGreen, xp1, yp1)
                    Case 4 : g.DrawString(DSTR, MyFont, Brushes.DarkOrange, xp1, yp1)
                    Case 5 : g.DrawString(DSTR, MyFont, Brushes.DarkCyan, xp1, yp1)
                End Select

                ' Each column converts the fraction to an object value by the same three cases as
                ' the single-field header. A far object with RayAiming 1 uses the linear FANG
                ' times fraction. A far object otherwise uses the arctangent form. A near object
                ' uses SCY0 times the fraction, in mm.
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    XC = ComAnalysis.FANG * ComAnalysis.MTFObj(ss)
                ElseIf ComAnalysis.RayAiming <> 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                    XC = ComAnalysis.SCY0 * ComAnalysis.MTFObj(ss)

                    If Math.Abs(DEFINI.Th(0)) >= 1.0E+8 Then
                        XC = Math.Atan(ComAnalysis.MTFObj(ss) * Math.Tan(ComAnalysis.FANG / 180 * LibSpline.Pi()))
                        XC = XC * 180.0# / LibSpline.Pi()
                    End If
                Else
                    XC = ComAnalysis.SCY0 * ComAnalysis.MTFObj(ss)
                End If

                If XC = 0 Then
                    data = VB6.Format(XC, "0.000")
                ElseIf (Math.Abs(XC) >= 1000 Or Math.Abs(XC) <= 0.001) Then
                    data = VB6.Format(XC, "0.000E+00")
                Else
                    data = VB6.Format(XC, "0.000")
                End If
                DSTR = RSet(data, 11)
                yp1 = CSng(yp1 + leny3)

                xp1 = CSng(yp2 + lenx6 + (NN - 1) * lenx6 * 10 / 12)

                Select Case ss
                    Case 1 : g.DrawString(DSTR, MyFont, Brushes.DarkBlue, xp1, yp1)
                    Case 2 : g.DrawString(DSTR, MyFont, Brushes.DarkMagenta, xp1, yp1)
                    Case 3 : g.DrawString(DSTR, MyFont, Brushes.DarkGreen, xp1, yp1)
                    Case 4 : g.DrawString(DSTR, MyFont, Brushes.DarkOrange, xp1, yp1)
                    Case 5 : g.DrawString(DSTR, MyFont, Brushes.DarkCyan, xp1, yp1)
                End Select

                ' A status code below −2 in MMTFtyp prints a dash in place of the image height for
                ' that column.
                XX = ComAnalysis.MTFCht(ss)
                If ComAnalysis.MMTFtyp(ss) < -2 Then
                    data = "-   "
                ElseIf XX = 0 Then
                    data = VB6.Format(XX, "0.000")
                ElseIf (Math.Abs(XX) >= 1000 Or Math.Abs(XX) <= 0.001) Then
                    data = VB6.Format(XX, "0.000E+00")
                Else
                    data = VB6.Format(XX, "0.000")
                End If
                DSTR = RSet(data, 11)

                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(yp2 + lenx6 + (NN - 1) * lenx6 * 10 / 12)

                Select Case ss
                    Case 1 : g.DrawString(DSTR, MyFont, Brushes.DarkBlue, xp1, yp1)
                    Case 2 : g.DrawString(DSTR, MyFont, Brushes.DarkMagenta, xp1, yp1)
                    Case 3 : g.DrawString(DSTR, MyFont, Brushes.DarkGreen, xp1, yp1)
                    Case 4 : g.DrawString(DSTR, MyFont, Brushes.DarkOrange, xp1, yp1)
                    Case 5 : g.DrawString(DSTR, MyFont, Brushes.DarkCyan, xp1, yp1)
                End Select

                ' Error codes −3 to −1 are always named. Codes 1 and 2, for G-MTF and D-MTF, are
                ' named only in develop or diagnostic display modes and show blanks otherwise. A
                ' code that matches no case leaves DSTR holding the padded image-height text from
                ' the row above.
                If ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1 Then
                    Select Case ComAnalysis.MMTFtyp(ss)
                        Case -3 : DSTR = "Chf-Err"
                        Case -2 : DSTR = "OPD-Err"
                        Case -1 : DSTR = "NoTrans"
                        Case 1 : DSTR = "G-MTF"
                        Case 2 : DSTR = "D-MTF"
                    End Select
                Else
                    Select Case ComAnalysis.MMTFtyp(ss)
                        Case -3 : DSTR = "Chf-Err"
                        Case -2 : DSTR = "OPD-Err"
                        Case -1 : DSTR = "NoTrans"
                        Case 1 : DSTR = "     "
                        Case 2 : DSTR = "     "
                    End Select  'the blank line for "no displayed" 
                End If

                DSTR = RSet(DSTR, 11)

                yp1 = CSng(yp1 + leny3)
                xp1 = CSng(yp2 + lenx6 + (NN - 1) * lenx6 * 10 / 12)

                Select Case ss
                    Case 1 : g.DrawString(DSTR, MyFont, Brushes.DarkBlue, xp1, yp1)
                    Case 2 : g.DrawString(DSTR, MyFont, Brushes.DarkMagenta, xp1, yp1)
                    Case 3 : g.DrawString(DSTR, MyFont, Brushes.DarkGreen, xp1, yp1)
                    Case 4 : g.DrawString(DSTR, MyFont, Brushes.DarkOrange, xp1, yp1)
                    Case 5 : g.DrawString(DSTR, MyFont, Brushes.DarkCyan, xp1, yp1)
                End Select

SKiPX:
            Next
        End If


        ' The image plane position is shown as the sum of the last two thicknesses. When TH(Msurf)
        ' is negative, the "+" is left out because the formatted value already starts with a minus
        ' sign. The trailing newline pushes the focus shift onto the next line of the same
        ' DrawString.
        If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispBfPos = 1 Then
            If ComAnalysis.Language = "ENG" Then
                If DEFINI.Th(DEFINI.Msurf) >= 0 Then
                    data = "Image Position: TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbNewLine
                Else
                    data = "Image Position: TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbNewLine
                End If
            Else
                If DEFINI.Th(DEFINI.Msurf) >= 0 Then
                    data = "基準像面位置：TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbNewLine
                Else
                    data = "基準像面位置：TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbNewLine
                End If
            End If
        Else
            data = ""
        End If

        ' Defocus prints with four decimals, or in exponent form under the same 1000 and 0.001
        ' magnitude limits used above.
        XC = ComAnalysis.DefocusZ
        If XC = 0 Then
            PL2mgnX = VB6.Format(XC, "0.0000")
        ElseIf (Math.Abs(XC) >= 1000 Or Math.Abs(XC) <= 0.001) Then
            PL2mgnX = VB6.Format(XC, "0.000E+00")
        Else
            PL2mgnX = VB6.Format(XC, "0.0000")
        End If
        size = g.MeasureString(PL2mgnX, MyFont)
        lenx6 = size.Width
        If ComAnalysis.Language = "ENG" Then
            PL2mgnX = data & "Focus Shift = " & PL2mgnX
        Else
            PL2mgnX = data & "デフォーカス量＝" & PL2mgnX
        End If
        ' Both branches move down one line. Table mode also resets x to the left margin, because
        ' xp1 still holds the x of the last table column.
        If ComAnalysis.RayInterFace <> 7 Then
            yp1 = CSng(leny3 + yp1)
        Else
            yp1 = CSng(leny3 + yp1)
            xp1 = CSng(leny3 * 0.5)
        End If
        g.DrawString(PL2mgnX, MyFont, Brushes.Black, xp1, yp1)

        ' Porint out Wave Length and their Weight.
        If ComAnalysis.Language = "ENG" Then
            DSTR = " Wavelen   Weight"
        Else
            DSTR = "  波長       荷重"
        End If
        size = g.MeasureString(DSTR, MyFont)
        ' The wavelength block is anchored to the right edge of the form. Its width is the heading
        ' width plus one text height, or two outside table mode. The heading starts three text
        ' heights in from the right edge, nine text heights down.
        If ComAnalysis.RayInterFace = 7 Then
            lenx6 = size.Width + leny3
        Else
            lenx6 = size.Width + leny3 * 2
        End If

        xp1 = CSng(Me.Width - lenx6 - 3 * leny3)

        yp1 = CSng(leny3 * 9)

        g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
        For ii = i To NBRw1

            ' Wavelengths print with six decimals and weights with three, one pair per row.
            DSTR = VB6.Format(ComAnalysis.WaveLen(ii), "0.000000")

            data = VB6.Format(ComAnalysis.WaveWgt(ii), "0.000")

            DSTR = DSTR & "    " & data & " "
            ' Data rows start one text height further right than the heading, so the values line
            ' up under it.
            xp1 = CSng(Me.Width - lenx6 - 2 * leny3)

            yp1 = CSng(yp1 + leny3)

            g.DrawString(DSTR, MyFont, Brushes.Black, xp1, yp1)
        Next

        If ComAnalysis.Language = "ENG" Then
            TmpDEF = "Frequency"
        Else
            TmpDEF = "周波数"
        End If
        size = g.MeasureString(TmpDEF, MyFont)
        lenx3 = size.Width
        leny3 = size.Height
        OutP.ForeColor = Color.Black

        ' The frequency caption sits just right of the end of the bottom axis, centred on the axis
        ' line.
        xp1 = CSng(MOX2 + leny3 * 0.5)
        yp1 = CSng(DEFINI.as_yzero - leny3 * 0.5)
        g.DrawString(TmpDEF, MyFont, Brushes.Black, xp1, yp1)

        ' The top frequency uses its own limits: exponent form at a magnitude of 100000 or more,
        ' or below 0.00001. It is centred under the right end of the axis, with LP/mm appended.
        PL1mgnX = VB6.Format(DEFINI.as_xdmax, "0.000")
        If System.Math.Abs(DEFINI.as_xdmax) >= 100000 Or System.Math.Abs(DEFINI.as_xdmax) < 0.00001 Then
            PL1mgnX = VB6.Format(DEFINI.as_xdmax, "0.000E+00")
        End If
        size = g.MeasureString(PL1mgnX, MyFont)
        lenx3 = size.Width
        leny3 = size.Height

        xp1 = CSng(MOX2 - lenx3 * 0.5)
        yp1 = CSng(MOY1 + leny3 * 0.3)
        g.DrawString(PL1mgnX & "LP/mm", MyFont, Brushes.Black, xp1, yp1)

        ' Ten ticks are spaced at one tenth of the axis length. The fifth and tenth are 0.6 text
        ' heights long and the rest are 0.3. Only the fifth gets a label, showing half of
        ' as_xdmax, because the tenth is already labelled with the maximum.
        dYL = (MOX2 - MOX1) * 0.1
        For i = 1 To 10 Step 1
            If i = (10 / 2) Then

                buttomlX = MOX1 + dYL * i
                buttomlY = MOY1
                toplX = buttomlX
                toplY = MOY1 - leny3 * 0.6
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)
                XC = DEFINI.as_xdmax * 0.5
                PL1mgnX = VB6.Format(XC, "0.000")
                If System.Math.Abs(XC) >= 100000 Or System.Math.Abs(XC) < 0.00001 Then
                    PL1mgnX = VB6.Format(XC, "0.000E+00")
                End If
                size = g.MeasureString(PL1mgnX, MyFont)
                lenx3 = size.Width
                leny3 = size.Height
                xp1 = CSng(MOX1 + dYL * i - lenx3 * 0.5)
                yp1 = CSng(MOY1 + leny3 * 0.3)
                g.DrawString(PL1mgnX, MyFont, Brushes.Black, xp1, yp1)
            ElseIf i = (10) Then
                buttomlX = MOX1 + dYL * i
                buttomlY = MOY1
                toplX = buttomlX
                toplY = MOY1 - leny3 * 0.6
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

            Else
                buttomlX = MOX1 + dYL * i
                buttomlY = MOY1
                toplX = buttomlX
                toplY = MOY1 - leny3 * 0.3
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)


            End If
        Next i

        ' The contrast-axis title defaults to MTF. RayInterFace 4 makes it G-MTF. 6 and 61 make it
        ' D-MTF, and add the PVopdLim value when DispPVopdLim or DevelopMode is 1.
        PL1mgnX = "MTF"
        If ComAnalysis.RayInterFace = 4 Then PL1mgnX = "G-MTF"


        If ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then
            PL1mgnX = "D-MTF" : If (ComAnalysis.DispPVopdLim = 1 Or ComAnalysis.DevelopMode = 1) Then
                If ComAnalysis.Language = "ENG" Then
                    PL1mgnX = VB6.Format(ComAnalysis.PVopdLim, "0.0") : PL1mgnX = "D-MTF(Max P-V OPD for Diffraction Calculation = " & PL1mgnX & " WVL1)"
                Else
                    PL1mgnX = VB6.Format(ComAnalysis.PVopdLim, "0.0") : PL1mgnX = "D-MTF(Diff適用の上限PV-OPD指定値=" & PL1mgnX & "λ)"
                End If
            End If
        End If
        ' RayInterFace 7 titles the contrast axis "MTF". The title is drawn just above the top-left
        ' corner.
        If ComAnalysis.RayInterFace = 7 Then
            PL1mgnX = "MTF"
        End If
        size = g.MeasureString(PL1mgnX, MyFont)
        lenx3 = size.Width
        leny3 = size.Height
        ' The title starts one text height left of the axis and 1.3 text heights above its top.
        xp1 = CSng(MOX1 - leny3)
        yp1 = CSng(MOY2 - leny3 * 1.3)
        g.DrawString(PL1mgnX, MyFont, Brushes.Black, xp1, yp1)

        size = g.MeasureString(PL1mgnX, MyFont)
        lenx3 = size.Width
        leny3 = size.Height

        ' Ticks on the contrast axis point right, into the plot, at tenths of the axis height.
        ' Only 0.5 and 1.0 are labelled, each right-aligned against the axis and centred on its
        ' tick, so the origin has no 0 label.
        dYL = (MOY1 - MOY2) * 0.1
        For i = 1 To 10 Step 1
            If i = (10 / 2) Then
                buttomlX = MOX1
                buttomlY = MOY1 - dYL * i
                toplX = MOX1 + leny3 * 0.6
                toplY = MOY1 - dYL * i
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)

                PL1mgnX = "0.5"
                size = g.MeasureString(PL1mgnX, MyFont)
                lenx3 = size.Width
                leny3 = size.Height
                xp1 = CSng(MOX1 - lenx3)
                yp1 = CSng(MOY1 - dYL * i - leny3 * 0.5)

                g.DrawString(PL1mgnX, MyFont, Brushes.Black, xp1, yp1)
            ElseIf i = (10) Then
                buttomlX = MOX1
                buttomlY = MOY1 - dYL * i
                toplX = MOX1 + leny3 * 0.6
                toplY = MOY1 - dYL * i
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)
                PL1mgnX = "1.0"

                size = g.MeasureString(PL1mgnX, MyFont)
                lenx3 = size.Width
                leny3 = size.Height
                xp1 = CSng(MOX1 - lenx3)
                yp1 = CSng(MOY1 - dYL * i - leny3 * 0.5)
                g.DrawString(PL1mgnX, MyFont, Brushes.Black, xp1, yp1)

            Else
                buttomlX = MOX1
                buttomlY = MOY1 - dYL * i
                toplX = MOX1 + leny3 * 0.3
                toplY = MOY1 - dYL * i
                g.DrawLine(Pens.Black, buttomlX, buttomlY, toplX, toplY)


            End If
        Next i

        ' The footnote appears only for RayInterFace 7 and only in diagnostic or develop mode.
        ' FftDirectFlag 0 reports the FFT method with both grid sizes. Any other value reports
        ' direct integration with the aperture grid only. PVopdLim uses the G3 format, so 1.23456
        ' prints as 1.23.
        If (ComAnalysis.DiffNote <> 0 Or ComAnalysis.DevelopMode <> 0) And ComAnalysis.RayInterFace = 7 Then
            If ComAnalysis.Language = "ENG" Then
                If ComAnalysis.FftDirectFlag = 0 Then
                    TmpDEF = "MTF(FFT) Aerture Grid:" & CStr(ComAnalysis.NpupilDev)
                    TmpDEF = TmpDEF & " FFT Grid:" & ComAnalysis.NfftGrid
                    TmpDEF = TmpDEF & " D/G Switch P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
                Else
                    TmpDEF = "MTF(Direct) Aerture Grid:" & CStr(ComAnalysis.NpupilDev)
                    TmpDEF = TmpDEF & " D/G Switch P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
                End If
            Else
                If ComAnalysis.FftDirectFlag = 0 Then
                    TmpDEF = "MTF(FFT) 開口グリッド:" & CStr(ComAnalysis.NpupilDev)
                    TmpDEF = TmpDEF & " FFTグリッド:" & ComAnalysis.NfftGrid
                    TmpDEF = TmpDEF & " D/G切替P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
                Else
                    TmpDEF = "MTF(直接積分) 開口グリッド:" & CStr(ComAnalysis.NpupilDev)
                    TmpDEF = TmpDEF & " D/G切替P-V OPD;" & ComAnalysis.PVopdLim.ToString("G3")
                End If
            End If
            xp1 = CSng(leny3 * 0.5)
            ' The footnote sits 1.1 text heights above the bottom of the output area, at the left
            ' margin.
            yp1 = CSng(OutP.Height - leny3 * 1.1)
            g.DrawString(TmpDEF, MyFont, Brushes.Black, xp1, yp1)
        End If

        ' Frees the drawing resources made at the start of the method. Nothing drawn depends on
        ' them after this point.
        Brush.Dispose()
        MyFont.Dispose()
        g.Dispose()
        Exit Sub
    End Sub
End Class
