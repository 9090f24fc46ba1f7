Imports System.Drawing
Imports System.Threading
Imports MIVIRO.ComAnalysis
Imports F = MIVIRO.My.MyProject

''' <summary>
''' Lens drawing, ray fans, field aberrations and graph reports, driven from the menus as a trial
''' user does. Figures are checked against a meridional ray trace written here: exact Snell
''' refraction through the lens files' spherical surfaces.
''' </summary>
Public Class GraphsTests
    ' Lenses/cooke.miviro: radius, thickness after, index after, for surfaces 1 to 7 (the image);
    ' stop at surface 3 with clear aperture 4.5, object at infinity, field 20 degrees, ray aiming on.
    Private Shared ReadOnly Cooke As Double(,) = {{21.25, 2.0, 1.6204}, {-158.65, 4.9, 1.0}, {-20.25, 1.0, 1.62},
        {19.7, 4.2, 1.0}, {141.25, 2.25, 1.6204}, {-17.285, 43.0, 1.0}, {0, 0, 1.0}}

    ''' <summary>Heights at each surface of a ray that starts at height y on the plane of surface 1's vertex.</summary>
    Private Shared Function Trace(lens As Double(,), y As Double, degrees As Double) As Double()
        Dim m = Math.Sin(degrees * Math.PI / 180), n = Math.Cos(degrees * Math.PI / 180)
        Dim z = 0.0, vertex = 0.0, index = 1.0
        Dim heights(lens.GetLength(0) - 1) As Double
        For i = 0 To lens.GetLength(0) - 1
            Dim r = lens(i, 0), ny = 0.0, nz = 1.0, s As Double
            If r = 0 Then
                s = (vertex - z) / n
            Else
                Dim c = vertex + r, b = (z - c) * n + y * m, q = (z - c) ^ 2 + y * y - r * r
                s = -b - Math.Sign(r) * Math.Sqrt(b * b - q)
            End If
            y += s * m : z += s * n
            If r <> 0 Then ny = -y / r : nz = -(z - vertex - r) / r
            Dim mu = index / lens(i, 2), cosI = m * ny + n * nz
            Dim g = Math.Sqrt(1 - mu * mu * (1 - cosI * cosI)) - mu * cosI
            m = mu * m + g * ny : n = mu * n + g * nz
            heights(i) = y : vertex += lens(i, 1) : index = lens(i, 2)
        Next
        Return heights
    End Function

    ''' <summary>Image height of the ray at this angle that crosses surface 3 (the stop) at height h.</summary>
    Private Shared Function ThroughStop(h As Double, degrees As Double) As Double
        Dim y0 = 0.0, y1 = 1.0, f0 = Trace(Cooke, y0, degrees)(2) - h, f1 = Trace(Cooke, y1, degrees)(2) - h
        For i = 1 To 40
            If Math.Abs(f1) < 0.000000000001 Then Exit For
            Dim y2 = y1 - f1 * (y1 - y0) / (f1 - f0)
            y0 = y1 : f0 = f1 : y1 = y2 : f1 = Trace(Cooke, y1, degrees)(2) - h
        Next
        Return Trace(Cooke, y1, degrees)(6)
    End Function

    Private Shared Sub Settle()
        For i = 1 To 5
            Ui.Settle()
            Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>The lowest and rightmost pixel of this colour: where the drawn ray meets the image plane.</summary>
    Private Shared Function RayEnd(picture As Bitmap, colour As Color) As Point
        Dim found As New Point(-1, -1)
        For x = 0 To picture.Width - 1
            For y = 0 To picture.Height - 1
                If picture.GetPixel(x, y).ToArgb() = colour.ToArgb() Then found = New Point(x, y)
            Next
        Next
        Return found
    End Function

    <Fact>
    Public Sub LensDrawingDrawsEachFieldsRayThroughTheStopAndZoomsAndMoves()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        ' Edit › Drawn Rays: one ray per field through the top of the stop, field 1.0 (blue) and 0.0 (magenta).
        Ui.Run(Sub() main.DrawCondition.PerformClick())
        Ui.Run(Sub()
                   Dim d = F.Forms.LensDrawCondition
                   For i As Short = 1 To DrawObjNbrV
                       d.DrawObjY(i).Text = If(i = 1, "1", "0") : d.DrawObjX(i).Text = "0"
                       d.DrawRefL(i).Text = "1" : d.DrawRefU(i).Text = "1" : d.DrawRaysNbr(i).Text = If(i <= 2, "1", "0")
                   Next
                   d.UpdateButton.PerformClick()
                   main.LensDrawButton.PerformClick()
               End Sub)
        Settle()
        Dim draw = Ui.Run(Function() F.Forms.LensDrawG)
        Dim shown = Function() Ui.Run(Function() New Bitmap(draw.DrawP.Image).Clone(New Rectangle(Point.Empty, draw.DrawP.Size), Imaging.PixelFormat.Format32bppArgb))
        Dim picture = shown()
        Dim blue = RayEnd(picture, Color.Blue), magenta = RayEnd(picture, Color.Magenta)
        ' Both rays end on the image plane, apart by the traced heights times the drawing's scale.
        Dim scale = Ui.Run(Function() DEFINI.as_ysca)
        Assert.InRange(blue.X - magenta.X, -1, 1)
        Assert.InRange(magenta.Y - blue.Y, (ThroughStop(4.5, 20) - ThroughStop(4.5, 0)) * scale - 2, (ThroughStop(4.5, 20) - ThroughStop(4.5, 0)) * scale + 2)

        ' Zoom Out shrinks the drawing by 1 - 0.2; Up moves it by a tenth of the picture height.
        Ui.Run(Sub() draw.ZoomOut.PerformClick())
        picture = shown()
        Dim zoomed = RayEnd(picture, Color.Magenta).Y - RayEnd(picture, Color.Blue).Y
        Assert.InRange(zoomed, 0.8 * (magenta.Y - blue.Y) - 2, 0.8 * (magenta.Y - blue.Y) + 2)
        Dim before = RayEnd(picture, Color.Blue)
        Ui.Run(Sub() draw.ToUp.PerformClick())
        Dim after = RayEnd(shown(), Color.Blue)
        Assert.Equal(before.X, after.X)
        Assert.InRange(before.Y - after.Y, Ui.Run(Function() draw.DrawP.Height) * 0.1 - 1, Ui.Run(Function() draw.DrawP.Height) * 0.1 + 1)
        Ui.Run(Sub() draw.Close())
    End Sub

    <Fact>
    Public Sub DrawnRaysSetupTakesAFiveDigitRayCount()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim rays = Ui.Run(Function() CType(DrawRaysNbrV.Clone(), Short()))
        Try
            ' Edit › Drawn Rays: 40000 rays in the first row, which its five characters allow.
            Ui.Run(Sub()
                       main.DrawCondition.PerformClick()
                       F.Forms.LensDrawCondition.DrawRaysNbr(1).Text = "40000"
                       F.Forms.LensDrawCondition.UpdateButton.PerformClick()
                   End Sub)
            Assert.Equal(Short.MaxValue, Ui.Run(Function() DrawRaysNbrV(1)))
        Finally
            Ui.Run(Sub()
                       If Application.OpenForms.OfType(Of Global.MIVIRO.LensDrawCondition)().Any() Then F.Forms.LensDrawCondition.Close()
                       Array.Copy(rays, DrawRaysNbrV, DrawRaysNbrV.Length)
                   End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub RayFanValuesEqualTheTracedTransverseErrors()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        ' Evaluate › Ray Fan Graphic Analysis for fields 1.0 and 0.0: the value at the pupil edge (+1,
        ' the top of the stop) is the traced ray's height less the chief ray's on the image plane.
        Ui.Run(Sub() main.RayAbeForObjGraph.PerformClick())
        Ui.Run(Sub()
                   Dim d = F.Forms.RayEval2G
                   For i As Short = 0 To 4
                       d.RayObjY(i).Text = If(i = 0, "1", "0")
                   Next
                   d.GraphOut.PerformClick()
               End Sub)
        Assert.True(Ui.Run(Function() F.Forms.AbeDrawG1.Visible))
        Assert.Equal(1.0, Ui.Run(Function() YFanYreL(1)))
        Assert.Equal(ThroughStop(4.5, 20) - ThroughStop(0, 20), Ui.Run(Function() YFanDY(1, 1, 1)), 0.000001)
        Assert.Equal(ThroughStop(4.5, 0) - ThroughStop(0, 0), Ui.Run(Function() YFanDY(2, 1, 1)), 0.000001)
        Ui.Run(Sub()
                   F.Forms.AbeDrawG1.Close()
                   F.Forms.RayEval2G.CloseButton.PerformClick()
               End Sub)

        ' Evaluate › Ray Fan Numeric Analysis with the Y fan from +0.5 down to -0.5 in 3 rays: the
        ' first ray crosses the stop at half its clear aperture.
        Dim first = 0.0, relative = 0.0
        Ui.Dialogs.Enqueue(Sub(listing)
                               first = YFanDY(0, 1, 1) : relative = YFanYreL(1)
                               listing.Close()
                           End Sub)
        Ui.Run(Sub() main.RayAbeForObj.PerformClick())
        Ui.Run(Sub()
                   Dim d = F.Forms.RayEval2
                   d.RayObjY(0).Text = "1"
                   d.RayYloBox.Text = "-0.5" : d.RayYupBox.Text = "0.5" : d.RayYNbrBox.Text = "3"
                   d.ExeButton.PerformClick()
                   d.CloseButton.PerformClick()
               End Sub)
        Assert.True(Ui.Run(Function() main.Enabled))
        Assert.Equal(0.5, relative)
        Assert.Equal(ThroughStop(2.25, 20) - ThroughStop(0, 20), first, 0.000001)
    End Sub

    <Fact>
    Public Sub RayFanOfOneRayTracesTheRayAtTheUpperLimit()
        Dim main = Ui.MainForm
        ' Lenses/listings-singlet.miviro: R1 50, t 6, n 1.5168, R2 -80, image 55 behind, stop at
        ' surface 1 of radius 5, object at infinity. Ray Fan Numeric Analysis on axis with one ray in
        ' each fan: the Y ray is the one at the upper limit 0.5 (y = 2.5), the X ray at 0.8 (x = 4).
        Ui.OpenLens("Lenses/listings-singlet.miviro")
        Ui.Dialogs.Enqueue(Sub(listing) listing.Close())
        Ui.Run(Sub() main.RayAbeForObj.PerformClick())
        Ui.Run(Sub()
                   Dim d = F.Forms.RayEval2
                   d.RayObjY(0).Text = "0"
                   d.RayYloBox.Text = "-0.5" : d.RayYupBox.Text = "0.5" : d.RayYNbrBox.Text = "1"
                   d.RayXloBox.Text = "0" : d.RayXupBox.Text = "0.8" : d.RayXNbrBox.Text = "1"
                   d.ExeButton.PerformClick()
                   d.CloseButton.PerformClick()
               End Sub)
        Dim singlet = {{50.0, 6.0, 1.5168}, {-80.0, 55.0, 1.0}, {0, 0, 1.0}}
        Ui.Run(Sub()
                   Assert.Equal(0.5, YFanYreL(1))
                   Assert.Equal(Trace(singlet, 2.5, 0)(2), YFanDY(0, 1, 1), 0.000001)
                   Assert.Equal(0.8, XFanXreL(1))
                   Assert.Equal(Trace(singlet, 4.0, 0)(2), XFanDX(0, 1, 1), 0.000001)
               End Sub)
    End Sub

    <Fact>
    Public Sub DistortionOfAFrontStopSingletIsBarrelOfTheTracedSize()
        Dim main = Ui.MainForm
        ' Lenses/graphs-landscape.miviro: stop (surface 1), 15 in front of a plano-convex singlet
        ' R 50, thickness 6, index 1.5168, image plane 92.79353 behind it; field 25 degrees.
        Ui.OpenLens("Lenses/graphs-landscape.miviro")
        Ui.Run(Sub() main.LongiAbe.PerformClick())
        Ui.Run(Sub() F.Forms.RayEval3.GraphOut.PerformClick())
        Assert.True(Ui.Run(Function() F.Forms.AbeDrawG2.Visible))
        ' The chief ray of the full field starts at the centre of the stop; the ideal height is the
        ' paraxial chief ray's on the same image plane.
        Dim real = Trace({{0, 15.0, 1.0}, {50.0, 6.0, 1.5168}, {0, 92.79353, 1.0}, {0, 0, 1.0}}, 0, 25)(3)
        Dim u = Math.Tan(25 * Math.PI / 180), y = 15 * u
        u = (u - y * 0.5168 / 50) / 1.5168
        y += 6 * u : u *= 1.5168 : y += 92.79353 * u
        Dim expected = (real / y - 1) * 100
        Assert.InRange(expected, -8.0, -6.0)
        Assert.Equal(expected, Ui.Run(Function() PLDist(1)), 0.000001)
        Ui.Run(Sub()
                   F.Forms.AbeDrawG2.Close()
                   F.Forms.RayEval3.CloseButton.PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' Report A's lateral colour with telecentric incidence and no ray aiming: the chief ray of each
    ''' wavelength is traced, so the F and C values are their image heights less the d one.
    ''' </summary>
    <Fact>
    Public Sub ReportALateralColourTracesEachWavelength()
        Dim main = Ui.MainForm
        ' Lenses/files-singlet.miviro (N-BK7 plano-convex, stop at surface 1, field 5 degrees) with telecentric incidence.
        Dim copy = Path.Combine(Path.GetTempPath(), "graphs-telecentric.miviro")
        File.WriteAllLines(copy, File.ReadAllLines("Lenses/files-singlet.miviro").Concat({"Itelecen 1"}))
        Ui.OpenLens(copy)
        Ui.Run(Sub() main.Mnu_GraphFanSpd.PerformClick())
        Settle()
        Dim image = Function(n As Double) Trace({{51.68, 4.0, n}, {0, 97.362848, 1.0}, {0, 0, 1.0}}, 0, 5)(2)
        Dim d = image(1.51680010973989)
        Ui.Run(Sub()
                   F.Forms.GraphReport.Close()
                   Assert.Equal(d, PLColor(1, 1), 9)
                   Assert.Equal(image(1.5223764850741) - d, PLColor(2, 1), 9)
                   Assert.Equal(image(1.51432242520311) - d, PLColor(3, 1), 9)
               End Sub)
    End Sub

    <Fact>
    Public Sub TrialUserGetsReportAButNoCopiesReportsBOrCOrNewDrawingConditions()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim seen = Ui.Messages.Count
        Ui.Run(Sub() main.LensDrawButton.PerformClick())
        Ui.Run(Sub() F.Forms.LensDrawG.CopyGraph.PerformClick())
        Ui.Run(Sub() main.DrawOption.PerformClick())
        Ui.Run(Sub() F.Forms.LensDrawOption.OKbutton.PerformClick())
        Ui.Run(Sub() F.Forms.LensDrawOption.CloseButton.PerformClick())

        Dim saved = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sav", "A-FanSpd.png")
        File.Delete(saved)
        Ui.Run(Sub() main.Mnu_GraphFanSpd.PerformClick())
        Settle()
        Dim report = Ui.Run(Function() F.Forms.GraphReport)
        Assert.True(Ui.Run(Function() report.Visible))
        ' The lens picture the report's copy would save (LensP.png) holds the drawn lens.
        Dim capture = Ui.Run(Function() report.CaptureControl3(report.DrawP))
        Dim picture = Ui.Run(Function() New Bitmap(report.DrawP.Image))
        Dim same = 0, inked = 0
        For x = 0 To capture.Width - 1
            For y = 0 To capture.Height - 1
                Dim p = picture.GetPixel(x, y).ToArgb()
                If p = Color.White.ToArgb() OrElse p = 0 Then Continue For
                inked += 1
                If p = capture.GetPixel(x, y).ToArgb() Then same += 1
            Next
        Next
        Assert.True(inked > 500)
        Assert.True(same > 0.95 * inked)
        Ui.Run(Sub() report.CopyGraph.PerformClick())
        Ui.Run(Sub() main.Mnu_GraphSpdMtf.PerformClick())
        Ui.Run(Sub() main.Mnu_GraphFanMtf.PerformClick())
        Settle()
        Assert.Equal({"Not available for unregistered user.", "Not available for unregistered user.",
                      "Not available for unregistered user.", "Not available for Unregistered user.",
                      "Not available for Unregistered user"}, Ui.MessagesSince(seen))
        Assert.False(File.Exists(saved))
        Ui.Run(Sub()
                   report.Close()
                   F.Forms.LensDrawG.Close()
               End Sub)
    End Sub
End Class
