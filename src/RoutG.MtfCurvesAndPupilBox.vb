' Draws MTF curves and the text header of a pupil or spot-diagram panel onto this form's drawing
' surfaces. PlotGMTFdata plots two rows of MTF values against spatial frequency, marking each
' sample with a letter and filling the shared Xpltemp/Ypltemp buffers that AkimaPlot then draws as
' a curve. PlotPupilBase_PicBox splits the client area into the OutP and OutQ panels, sets the
' as_* origin and range fields, and returns one common pupil scale through its ByRef arguments. It
' then prints the lens title, field, pupil, wavelength and transmission data, followed by a
' legend. PlotGMTFdata draws with as_xzero, as_yzero, as_xsca and as_ysca, so those fields must
' already hold the current plot's origin and scale before it runs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the same pass twice: first over MTFG row 1, labelled "T", then over row 2, labelled
    ''' "S". Each pass draws a letter at every frequency step and leaves the points in
    ''' Xpltemp/Ypltemp for AkimaPlot.
    ''' </summary>
    Private Sub PlotGMTFdata()
        ' The drawing goes straight onto the form through CreateGraphics. Anything drawn this way
        ' is lost the next time the form repaints.
        Dim gr As Graphics = Me.CreateGraphics
        Dim fo0 As New System.Drawing.Font("ＭＳ 明朝", 8, FontStyle.Regular)
        Dim bsb0 As New System.Drawing.SolidBrush(Color.Black)
        Dim sz As New SizeF
        Dim i, j, x As Double
        Dim xx, yy As Double
        Dim int1, int2 As Single
        Dim t As Double
        Dim s As String

        i = as_xzero : j = as_yzero - ComAnalysis.MTFG(1, 0) * as_ysca
        ' Slot 1 holds the zero-frequency point (MTFG column 0), so sample isagi is stored in slot
        ' isagi+1. The buffer therefore holds MTFstepNbr+1 points, which is the count passed to
        ' AkimaPlot.
        Xpltemp(1) = 0.0# : Ypltemp(1) = ComAnalysis.MTFG(1, 0)
        For isagi As Short = 1 To ComAnalysis.MTFstepNbr
            ' Screen x grows with frequency. Screen y is subtracted from as_yzero because pixel y
            ' grows downward. For example, with as_yzero=300 and as_ysca=200, an MTF value of 0.5
            ' gives yy=200, which is 100 pixels above the axis.
            xx = as_xzero + ComAnalysis.MtfFrequency(isagi) * as_xsca
            '2016/2/8
            If RayInterFace = 4 And RayAiming = 0 Then
                ' RayInterFace 4, and RayInterFace 7 with MMTFtyp=1, plot the magnitude of the
                ' value. RayInterFace 6 or 61, and 7 with MMTFtyp=2, plot the signed value. If no
                ' branch matches, yy keeps the value it held before.
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(1, isagi)) * as_ysca
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(1, isagi)) * as_ysca
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                yy = as_yzero - ComAnalysis.MTFG(1, isagi) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 0 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(1, isagi)) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 1 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(1, isagi)) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 2 Then
                yy = as_yzero - ComAnalysis.MTFG(1, isagi) * as_ysca
            End If
            i = xx : j = yy
            ' Measuring the letter and subtracting half its width and height centres the glyph on
            ' the data point instead of hanging it from its top-left corner.
            s = "T" : sz = gr.MeasureString(s, fo0)
            x = sz.Width : t = sz.Height
            int1 = xx - (x * 0.5) : int2 = yy - (t * 0.5)
            ' Outside RayInterFace 7 the colour is fixed per curve. Under 7 the colour follows
            ' iMTFfield 1–5, so T and S of one field share a colour. A field index outside 1–5
            ' draws no marker.
            If RayInterFace <> 7 Then
                gr.DrawString(s, fo0, Brushes.DarkGreen, int1, int2)
            Else
                Select Case ComAnalysis.iMTFfield
                    Case 1
                        gr.DrawString(s, fo0, Brushes.DarkBlue, int1, int2)
                    Case 2
                        gr.DrawString(s, fo0, Brushes.DarkMagenta, int1, int2)
                    Case 3
                        gr.DrawString(s, fo0, Brushes.DarkGreen, int1, int2)
                    Case 4
                        gr.DrawString(s, fo0, Brushes.DarkOrange, int1, int2)
                    Case 5
                        gr.DrawString(s, fo0, Brushes.DarkCyan, int1, int2)
                End Select
            End If


            ' The stored value uses the same magnitude-or-signed choice as the marker above, so
            ' the fitted curve passes through the drawn letters.
            Xpltemp(isagi + 1) = ComAnalysis.MtfFrequency(isagi)
            If RayInterFace = 4 And RayAiming = 0 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(1, isagi))
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(1, isagi))
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Ypltemp(isagi + 1) = ComAnalysis.MTFG(1, isagi)
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 0 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(1, isagi))
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 1 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(1, isagi))
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 2 Then
                Ypltemp(isagi + 1) = ComAnalysis.MTFG(1, isagi)
            End If
        Next isagi
        ' AkimaPlot must run here, before the S pass starts, because that pass overwrites the same
        ' Xpltemp/Ypltemp slots.
        AkimaPlot(1, Me, 1, ComAnalysis.MTFstepNbr + 1)

        i = as_xzero : j = as_yzero - ComAnalysis.MTFG(2, 0) * as_ysca
        Xpltemp(1) = 0.0# : Ypltemp(1) = ComAnalysis.MTFG(2, 0)
        For isagi As Short = 1 To ComAnalysis.MTFstepNbr
            xx = as_xzero + ComAnalysis.MtfFrequency(isagi) * as_xsca
            '2016/2/8
            If RayInterFace = 4 And RayAiming = 0 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(2, isagi)) * as_ysca
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(2, isagi)) * as_ysca
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                yy = as_yzero - ComAnalysis.MTFG(2, isagi) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 0 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(2, isagi)) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 1 Then
                yy = as_yzero - Math.Abs(ComAnalysis.MTFG(2, isagi)) * as_ysca
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 2 Then
                yy = as_yzero - ComAnalysis.MTFG(2, isagi) * as_ysca
            End If
            i = xx : j = yy
            s = "S" : sz = gr.MeasureString(s, fo0)
            x = sz.Width : t = sz.Height
            int1 = xx - (x * 0.5) : int2 = yy - (t * 0.5)
            If RayInterFace <> 7 Then
                gr.DrawString(s, fo0, Brushes.Magenta, int1, int2)
            Else
                Select Case ComAnalysis.iMTFfield
                    Case 1
                        gr.DrawString(s, fo0, Brushes.DarkBlue, int1, int2)
                    Case 2
                        gr.DrawString(s, fo0, Brushes.DarkMagenta, int1, int2)
                    Case 3
                        gr.DrawString(s, fo0, Brushes.DarkGreen, int1, int2)
                    Case 4
                        gr.DrawString(s, fo0, Brushes.DarkOrange, int1, int2)
                    Case 5
                        gr.DrawString(s, fo0, Brushes.DarkCyan, int1, int2)
                End Select
            End If

            Xpltemp(isagi + 1) = ComAnalysis.MtfFrequency(isagi)
            If RayInterFace = 4 And RayAiming = 0 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(2, isagi))
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(2, isagi))
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Ypltemp(isagi + 1) = ComAnalysis.MTFG(2, isagi)
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 0 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(2, isagi))
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 1 And RayAiming = 1 Then
                Ypltemp(isagi + 1) = Math.Abs(ComAnalysis.MTFG(2, isagi))
            ElseIf RayInterFace = 7 And ComAnalysis.MMTFtyp(ComAnalysis.iMTFfield) = 2 Then
                Ypltemp(isagi + 1) = ComAnalysis.MTFG(2, isagi)
            End If
        Next isagi
        ' The same point range is used as for the T curve, but a different first argument.
        AkimaPlot(5, Me, 1, ComAnalysis.MTFstepNbr + 1)
        gr.Dispose()
        fo0.Dispose()
        bsb0.Dispose()
    End Sub

    ''' <summary>
    ''' The two ByRef arguments receive the pixels-per-unit scale for the pupil plot. Both end up
    ''' equal, so a circular pupil stays circular.
    ''' </summary>
    Private Sub PlotPupilBase_PicBox(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
        Dim i As Short
        Dim w As Integer
        Dim p, q As Double
        Dim xmin, xmax As Double
        Dim xaxis As Double
        Dim tr, ru As Double
        Dim s As String
        Dim wx, wy, ww As String
        Dim bbb, ccc, eee, fff As String

        Dim gr As Graphics = AutoRedraw(OutQ)
        Dim fo0 As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim bsb0 As New System.Drawing.SolidBrush(Color.Black)
        Dim sz As New SizeF
        Dim TextX, TextY As Single
        Dim sx As Double

        Dim r As Double = Clap(1)
        Dim xclap As Single = ClientRectangle.Width * 0.5
        Dim yclap As Single = ClientRectangle.Height - 34
        i = 0

        ' Below a 34-pixel strip at the top, OutP fills the left half of the client area and OutQ
        ' fills the right half.
        OutP.Top = 34 : OutP.Left = 0 : OutP.Width = ClientRectangle.Width * 0.5 : OutP.Height = ClientRectangle.Height - 34
        OutQ.Top = 34 : OutQ.Left = ClientRectangle.Width * 0.5 : OutQ.Width = ClientRectangle.Width * 0.5 : OutQ.Height = ClientRectangle.Height - 34

        ' The origin sits at OutQ's horizontal centre and 65% of the way down, and the data range
        ' is ±PupilRadius on both axes.
        as_xzero = OutQ.Width * 0.5
        as_yzero = OutQ.Height * 0.65
        as_xdmin = -ComAnalysis.PupilRadius : as_xdmax = ComAnalysis.PupilRadius
        as_ydmin = -ComAnalysis.PupilRadius : as_ydmax = ComAnalysis.PupilRadius

        ' Each axis scale is computed separately, using 60% of the width or 50% of the height over
        ' the pupil diameter, and then the smaller one is used for both. For a 400×300 panel with
        ' radius 2: xsca=240/4=60 and ysca=150/4=37.5, so both become 37.5.
        outq_xsca = OutQ.Width * 0.6 / (as_xdmax - as_xdmin)
        outq_ysca = OutQ.Height * 0.5 / (as_ydmax - as_ydmin)
        If outq_ysca >= outq_xsca Then
            outq_ysca = outq_xsca
        Else
            outq_xsca = outq_ysca
        End If
        xmin = OutQ.Width * 0.1 / outq_xsca
        tr = as_yzero - as_ydmin * outq_ysca
        xmax = as_yzero - as_ydmax * outq_ysca
        xaxis = as_xzero + as_xdmin * outq_xsca
        ru = as_xzero + as_xdmax * outq_xsca

        gr.Clear(Color.White)

        '矩形領域内の表題文字列と光線追跡計算データの印字
        'Calculation data for ray tracing
        s = Mid(LensHeadder, 1, 60)
        sz = gr.MeasureString(s, fo0)
        ' Every text line is indented by half a line height. TextY advances by the measured height
        ' q before each following line.
        p = sz.Width : q = sz.Height : TextX = q * 0.5 : TextY = 0.0F
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            s = "  ***** Spot Diagram generation data *****"
        Else
            s = "  ***** スポットダイヤグラム生成データ *****"
        End If
        sz = gr.MeasureString(s, fo0)
        p = sz.Width : q = sz.Height : TextY = TextY + q : TextX = q * 0.5
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        'Relative Y-object height
        '相対物体高=	     0.000 【半画角= 0.000 度】
        sx = RayObjYV
        ' Zero prints as 0.000. Magnitudes of at least 1000 or at most 0.001 switch to exponent
        ' form, so 0.0005 prints as 5.000E-04. Everything else prints with three decimals.
        If sx = 0.0! Then
            wx = Format(sx, "0.000")
        ElseIf Math.Abs(sx) >= 1.0E+03 Or Math.Abs(sx) <= 1.0E-03 Then
            wx = Format(sx, "0.000E+00")
        Else
            wx = Format(sx, "0.000")
        End If

        ' This measures the previous title string only to get the line height for the next row.
        sz = gr.MeasureString(s, fo0)
        p = sz.Width : q = sz.Height : TextY = TextY + q : TextX = q * 0.5
        Dim chiefangl As Double
        Dim chiefangl2 As String
        ' When RayAiming is 1 and |Th(0)| is at least 1e8, the field is labelled as a fraction of
        ' FANG, with FANG×sx shown in degrees.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
            If Language = "ENG" Then
                wx = "Frac field angle =" & wx & "(" & Format((FANG * sx), "0.000") & "deg)"
            Else
                wx = "半画角比率＝" & wx & "(" & Format((FANG * sx), "0.000") & "度)"
            End If
        Else
            ' Otherwise the value starts as SCY0×RayObjYV (shown in mm). When |Th(0)| is at least
            ' 1e8 it is replaced by atan(RayObjYV·tan FANG) in degrees. For example, FANG=20 and
            ' RayObjYV=0.5 give atan(0.5×0.364), about 10.3 degrees.
            chiefangl = SCY0 * RayObjYV
            If Math.Abs(Th(0)) >= 1.0E+08 Then
                chiefangl = Math.Atan(RayObjYV * Math.Tan(FANG / 180.0 * Pi))
                chiefangl = chiefangl * 180.0 / Pi
            End If

            If chiefangl = 0.0# Then
                chiefangl2 = Format(chiefangl, "0.000")
            ElseIf Math.Abs(chiefangl) >= 1.0E+03 Or
                    Math.Abs(chiefangl) <= 1.0E-03 Then
                chiefangl2 = Format(chiefangl, "0.000E+00")
            Else
                chiefangl2 = Format(chiefangl, "0.000")
            End If
            If Language = "ENG" Then
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    wx = "Frac Obj Ht = " & wx & "(" & chiefangl2 & "mm) "
                Else
                    wx = "Frac Obj Ht = " & wx & "(" & chiefangl2 & "deg) "
                End If
            Else
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    wx = "物体高比率＝" & wx & "(" & chiefangl2 & "mm) "
                Else
                    wx = "物体高比率＝" & wx & "(" & chiefangl2 & "度) "
                End If
            End If
        End If

        ' The chief ray value is appended to the field text built above, so both share one line.
        ' The measurement here supplies q for the next line.
        sx = ChiefMemory(1)
        If sx = 0.0! Then
            s = Format(sx, "0.000")
        ElseIf Math.Abs(sx) >= 1.0E+03 Or Math.Abs(sx) <= 1.0E-03 Then
            s = Format(sx, "0.000E+00")
        Else
            s = Format(sx, "0.000")
        End If
        sz = gr.MeasureString(s, fo0)
        p = sz.Width : q = sz.Height

        'Chief Ray Hight =     0.000 
        If Language = "ENG" Then
            s = wx & "Chief Ray Hight =" & s
        Else
            s = wx & "  主光線像高＝" & s
        End If
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        ' Pupil position and shift use four decimals in the middle range, not three. Without a
        ' positive ASTOP, a notice is printed instead.
        If ASTOP > 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil        'Ent Pupil：Srf.1 to          0.000
            sx = PupilPosition
            If sx = 0.0! Then
                wy = Format(sx, "0.000")
            ElseIf Math.Abs(sx) < 1.0E-03 Or Math.Abs(sx) >= 1.0E+03 Then
                wy = Format(sx, "0.000E+00")
            Else
                wy = Format(sx, "0.0000")
            End If

            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt1
            sx = PupilShift
            If sx = 0.0! Then
                ww = Format(sx, "0.000")
            ElseIf Math.Abs(sx) < 1.0E-03 Or Math.Abs(sx) >= 1.0E+03 Then
                ww = Format(sx, "0.000E+00")
            Else
                ww = Format(sx, "0.0000")
            End If

            If Language = "ENG" Then
                s = "Ent Pupil：Srf.1 to " & wy & ", Y-shift " & ww
            Else
                s = "入射瞳位置：第1面より" & wy & "、Y方向シフト " & ww
            End If
        Else
            If Language = "ENG" Then
                s = "Invalid STOP surface"
            Else
                s = "参照面は第1面"
            End If
        End If
        TextY = TextY + q : TextX = q * 0.5
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            s = "   Wavelength"        '   Wavelength
        Else
            s = "       波  長"
        End If
        sz = gr.MeasureString(s, fo0)
        p = sz.Width : q = sz.Height
        ' Each column is padded to 8 characters behind a 13-character row title, so the values
        ' line up under one another in every table row. PadLeft does not shorten a value longer
        ' than 8 characters, and such a value shifts the rest of its row.
        For iWave = 1 To Nwave
            s = s & (Format(WaveLen(iWave), "0.00000")).PadLeft(8)
        Next iWave
        TextY = TextY + q
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        TextY = TextY + q : TextX = q * 0.5
        If Language = "ENG" Then
            s = "       Weight"
        Else
            s = "     波長荷重"
        End If
        For iWave = 1 To Nwave
            s = s & (Format(ComAnalysis.WaveWgt(iWave), "0.00000")).PadLeft(8)
        Next iWave
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            s = "Incident rays"
        Else
            s = " 入射光線本数"
        End If
        TextY = TextY + q : TextX = q * 0.5
        For iWave = 1 To Nwave
            ' Ray counts are shown doubled. When SPDwaveNbr is nonzero, only that wavelength shows
            ' its count and every other column prints 0. For example, with SPDwaveNbr=2 and three
            ' wavelengths, columns 1 and 3 read 0.
            w = Npupili(iWave) * 2
            If SPDwaveNbr <> 0 And iWave <> SPDwaveNbr Then w = 0
            ww = Format(w, "####0")
            s = s & ww.PadLeft(8)
        Next iWave
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            s = "  Trans. rays"
        Else
            s = " 全系透過本数"
        End If
        TextY = TextY + q : TextX = q * 0.5
        For iWave = 1 To Nwave
            w = Npupilii(iWave) * 2
            If SPDwaveNbr <> 0 And iWave <> SPDwaveNbr Then w = 0
            ww = Format(w, "####0")
            s = s & ww.PadLeft(8)
        Next iWave
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            s = "  Trans. rate"     'Trans. rate=0.876
        Else
            s = " 全系透過比率"
        End If
        TextY = TextY + q : TextX = q * 0.5
        For iWave = 1 To Nwave
            p = 0.0#
            w = Npupili(iWave)
            If SPDwaveNbr <> 0 And iWave <> SPDwaveNbr Then w = 0
            ' The rate divides transmitted by incident rays using the undoubled counts; the
            ' doubling above would cancel anyway. For example, 876 of 1000 gives 0.876. A zero
            ' count leaves p at 0, so there is no division by zero.
            If w <> 0 Then p = CDbl(Npupilii(iWave)) / CDbl(w)
            If p = 0.0# Then
                ww = Format(p, "0.000")
            ElseIf Math.Abs(p) >= 1.0E+03 Or
                   Math.Abs(p) <= 1.0E-03 Then
                ww = Format(p, "0.000E+00")
            Else
                ww = Format(p, "0.000")
            End If
            s = s & ww.PadLeft(8)
        Next iWave
        gr.DrawString(s, fo0, Brushes.Black, TextX, TextY)

        If Language = "ENG" Then
            ccc = "  X  Blocked before STOP"
            eee = "  +  Blocked after STOP"
            bbb = "O Transmitted"
            fff = "  ＋ Blocked"  '2016/10/21
        Else
            ccc = "  × 絞り面前に不透過"
            eee = "  ＋ 絞り面以後に不透過"
            bbb = "０ 全系透過"
            fff = "  ＋ 途中面で不透過"
        End If
        ' The legend goes on the bottom line of OutQ. With ComAnalysis.ASTOP at 0 it shows two
        ' entries, otherwise three. Each entry starts where the measured width of the previous one
        ' ends.
        If ComAnalysis.ASTOP = 0 Then
            TextY = OutQ.Height - q : TextX = q * 0.5
            gr.DrawString(bbb, fo0, Brushes.DarkGreen, TextX, TextY)
            sz = gr.MeasureString(bbb, fo0)
            p = sz.Width : q = sz.Height : TextX = TextX + p
            gr.DrawString(fff, fo0, Brushes.Magenta, TextX, TextY)
        Else
            TextY = OutQ.Height - q : TextX = q * 0.5
            gr.DrawString(bbb, fo0, Brushes.DarkGreen, TextX, TextY)
            sz = gr.MeasureString(bbb, fo0)
            p = sz.Width : q = sz.Height : TextX = TextX + p

            gr.DrawString(eee, fo0, Brushes.Magenta, TextX, TextY)
            sz = gr.MeasureString(eee, fo0)
            p = sz.Width : q = sz.Height : TextX = TextX + p

            gr.DrawString(ccc, fo0, Brushes.Red, TextX, TextY)

        End If

        ' The graphics object, font and brush are released here. Invalidate then asks OutQ to
        ' repaint so the new content appears.
        gr.Dispose()
        fo0.Dispose()
        bsb0.Dispose()
        OutQ.Invalidate()
    End Sub
End Class 'RoutG
