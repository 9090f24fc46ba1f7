Imports System.Globalization
Imports MIVIRO.DEFINI

''' <summary>
''' The text listings in the Rout window: paraxial data, lens data, Seidel sums, a single ray and
''' surface sag, each started as a user starts it, with the figures worked out here by hand.
''' </summary>
Public Class ListingsTests
    Implements IDisposable
    Private Const Glass As Double = 1.5168

    Private Shared ReadOnly Property Rout As Global.MIVIRO.Rout
        Get
            Return Global.MIVIRO.My.MyProject.Forms.Rout
        End Get
    End Property

    ''' <summary>Each test ends as it began, with the lens editor closed; the lens is not saved.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Ui.Run(Function() EditOpen) = 0 Then Return
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.Run(Sub() Ui.MainForm.EditClose.PerformClick())
    End Sub

    ''' <summary>The numbers of the line that follows the first line holding the heading.</summary>
    Private Shared Function Below(ByVal text As String, ByVal heading As String) As Double()
        Dim lines = text.Split({vbCrLf}, StringSplitOptions.None)
        Return Numbers(lines(Array.FindIndex(lines, Function(l) l.Contains(heading)) + 1))
    End Function

    Private Shared Function Numbers(ByVal line As String) As Double()
        Dim v As Double
        Return line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).Where(Function(w) Double.TryParse(w, NumberStyles.Float, CultureInfo.InvariantCulture, v)).Select(Function(w) Double.Parse(w, CultureInfo.InvariantCulture)).ToArray()
    End Function

    ''' <summary>The row of a table whose first word is the surface number (or label).</summary>
    Private Shared Function Row(ByVal text As String, ByVal first As String) As String
        Return text.Split({vbCrLf}, StringSplitOptions.None).Last(Function(l) l.Trim().Split(" "c, ControlChars.Tab)(0) = first)
    End Function

    ''' <summary>Paraxial y-u trace (object at infinity when u = 0); gives the last angle and the Seidel spherical sum.</summary>
    Private Shared Function Paraxial(ByVal y As Double, ByVal u As Double, ByVal c As Double(), ByVal n As Double(), ByVal t As Double(), ByRef spherical As Double) As Double
        spherical = 0
        For k = 0 To c.Length - 1
            Dim n0 As Double = If(k = 0, 1.0, n(k - 1))
            Dim u1 As Double = (n0 * u - y * c(k) * (n(k) - n0)) / n(k)
            spherical += -(n0 * (u + y * c(k))) ^ 2 * y * (u1 / n(k) - u / n0)
            y += t(k) * u1
            u = u1
        Next
        Return u
    End Function

    ''' <summary>
    ''' Evaluate › Paraxial and the Paraxial button list the singlet's focal length, back focus, F-number
    ''' and exit pupil as the thick-lens formulas give them; the triplet at a finite conjugate, its magnification.
    ''' </summary>
    <Fact>
    Public Sub ParaxialListingGivesTheThickLensFigures()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/listings-singlet.miviro")
        Dim c1 = 1 / 50.0, c2 = -1 / 80.0, t = 6.0
        Dim f = 1 / ((Glass - 1) * (c1 - c2) + (Glass - 1) ^ 2 * t * c1 * c2 / Glass)
        Dim back = f * (1 - (Glass - 1) * t * c1 / Glass)
        ' The stop is the first surface: its image through the second surface, seen from inside the glass.
        Dim exitPupil = 1 / ((1 - Glass) * c2 - Glass / t)
        For Each start In New Action() {Sub() main.ParaxialTrace.PerformClick(), Sub() main.Kakunin.PerformClick()}
            Ui.Run(start)
            Ui.Settle()
            Dim text = Ui.Run(Function() Listing(Rout, "ParaRayClip0"))
            Assert.Equal("Paraxial Setup data", Ui.Run(Function() Rout.Text))
            Dim focal = Below(text, "E.F.L.")
            Assert.Equal(f, focal(0), 5)
            Assert.Equal(back, focal(4), 5)
            Assert.Equal(f / 10, Below(text, "F-Nbr")(3), 5)
            Assert.Equal(exitPupil, Below(text, "Exit Pupil")(2), 5)
            ' Each heading line has as many tab-separated cells as the value line below it.
            Dim lines = text.Split({vbCrLf}, StringSplitOptions.None)
            For Each heading In {"E.F.L.", "Magnification", "Exit Pupil", "F-Nbr", "Image Height"}
                Dim k = Array.FindIndex(lines, Function(l) l.Contains(heading))
                Assert.Equal(lines(k + 1).Split(ControlChars.Tab).Length, lines(k).Split(ControlChars.Tab).Length)
            Next
            Ui.Run(Sub() Rout.Close())
            Assert.True(Ui.Run(Function() main.Enabled))
        Next

        Ui.OpenLens("Lenses/listings-triplet.miviro")
        Dim s As Double
        Dim last = Paraxial(3, 0.01, {1 / 24, -1 / 300, -1 / 25, 1 / 22, 1 / 120, -1 / 20.0}, {1.6204, 1, 1.62, 1, 1.6204, 1}, {3, 4.5, 1.2, 4.5, 3, 50}, s)
        Ui.Run(Sub() main.ParaxialTrace.PerformClick())
        Dim triplet = Ui.Run(Function() Listing(Rout, "ParaRayClip0"))
        Ui.Run(Sub() Rout.Close())
        Assert.Equal(300, Below(triplet, "E.F.L.")(3), 6)
        Assert.Equal(0.01 / last, Below(triplet, "Magnification")(3), 5)
    End Sub

    ''' <summary>
    ''' Evaluate › Third-order aberration: a plano-convex lens has under-corrected (positive) spherical
    ''' aberration, about four times larger with its flat side to the object; both sums as worked out here
    ''' surface by surface, for the lens scaled to unit focal length and unit height.
    ''' </summary>
    <Fact>
    Public Sub SeidelSphericalOfAPlanoConvexLensInBothOrientations()
        Dim totals As New List(Of Double)
        Dim expected As New List(Of Double)
        For Each lens In {"listings-planoconvex.miviro", "listings-convexplano.miviro"}
            Ui.OpenLens("Lenses/" & lens)
            Ui.Run(Sub() Ui.MainForm.Seidel3abe.PerformClick())
            Ui.Settle()
            Assert.Equal("Seidel 3rd Order Aberration", Ui.Run(Function() Rout.Text))
            Dim table = Ui.Run(Function() Listing(Rout, "Seidel3Out0"))
            ' The total row has as many tab-separated cells as the heading, its label under "No.".
            Assert.Equal(table.Split({vbCrLf}, StringSplitOptions.None)(0).Split(ControlChars.Tab).Length, Row(table, "TTL").Split(ControlChars.Tab).Length)
            totals.Add(Numbers(Row(table, "TTL"))(0))
            Ui.Run(Sub() Rout.Close())
        Next
        Dim s As Double
        For Each c In {New Double() {1 / 50.0, 0}, New Double() {0, -1 / 50.0}}
            Dim f = -1 / Paraxial(1, 0, c, {Glass, 1}, {5, 0}, s)
            expected.Add(s * f ^ 3)
        Next
        Assert.True(totals(0) > 0 AndAlso totals(1) > 0)
        Assert.Equal(expected(0), totals(0), 5)
        Assert.Equal(expected(1), totals(1), 5)
        Assert.Equal(expected(1) / expected(0), totals(1) / totals(0), 4)
    End Sub

    ''' <summary>
    ''' Evaluate › Ray trace lists the ray at each surface as an exact trace by Snell's law gives it, and
    ''' a ray that misses the first surface is reported in its row, not thrown.
    ''' </summary>
    <Fact>
    Public Sub RayTraceListsEachSurfaceAndReportsAMiss()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/listings-singlet.miviro")
        Ui.Run(Sub() main.RayTrace.PerformClick())
        Dim dialog = Ui.Run(Function() Global.MIVIRO.My.MyProject.Forms.RayTraceDialog)
        Dim text As String = Nothing, title As String = Nothing
        Dim trace = Sub(fraction As String)
                        Ui.Run(Sub() dialog.RayRefY.Text = fraction)
                        Ui.Dialogs.Enqueue(Sub(w) w.BeginInvoke(Sub()
                                                                    Application.DoEvents()
                                                                    title = w.Text
                                                                    text = Listing(w, "RayMemoClip", 1)
                                                                    w.Close()
                                                                End Sub))
                        Ui.Run(Sub() dialog.ExeButton.PerformClick())
                    End Sub
        Ui.Run(Sub()
                   dialog.RayObjY.Text = "0" : dialog.RayRefX.Text = "0" : dialog.WaveNbr.Text = "1"
               End Sub)
        Dim said = Ui.Messages.Count
        trace("0.7")
        Assert.Equal("Raytrace Result", title)

        ' By hand: a ray parallel to the axis at 0.7 of the 5 mm pupil meets R1 = 50 at y = 3.5.
        Dim y = 3.5, z = 50 - Math.Sqrt(50 ^ 2 - y ^ 2), L = 0.0, M = 1.0
        Dim refract = Sub(centre As Double, radius As Double, ratio As Double)
                          Dim ny = -y / radius, nz = (centre - z) / radius
                          Dim cosI = L * ny + M * nz
                          Dim g = Math.Sqrt(1 - ratio ^ 2 * (1 - cosI ^ 2)) - ratio * cosI
                          L = ratio * L + g * ny : M = ratio * M + g * nz
                      End Sub
        refract(50, 50, 1 / Glass)
        ' To the sphere R2 = -80 whose vertex is 6 further on, then the image plane 55 beyond.
        Dim b = y * L + (z - 6 + 80) * M
        Dim s = -b + Math.Sqrt(b ^ 2 - (y ^ 2 + (z - 6 + 80) ^ 2 - 80 ^ 2))
        y += s * L : z += s * M
        refract(6 - 80, -80, Glass)
        Dim image = y + (6 + 55 - z) * L / M

        Dim first = Numbers(Row(text, "1")), last = Numbers(Row(text, "3"))
        Assert.Equal(3.5, first(1), 5)
        Assert.Equal(image, last(1), 5)
        Assert.Equal(L, last(10), 5)
        Assert.Equal(M, last(12), 5)

        ' 12 x 5 mm is beyond the radius of the first surface.
        trace("12")
        Assert.Equal("1 Ray does not intersect the surface", Row(text, "1").Trim())
        Assert.Equal(said, Ui.Messages.Count)
        Ui.Run(Sub() dialog.CloseButton.PerformClick())
        Assert.True(Ui.Run(Function() main.Enabled))
    End Sub

    ''' <summary>
    ''' A ray traced at the second wavelength (F) through the N-BK7 singlet: its refraction angles obey Snell's law
    ''' with the indices of that wavelength.
    ''' </summary>
    <Fact>
    Public Sub RayTraceRefractionAnglesAtTheTracedWavelength()
        Ui.OpenLens("Lenses/files-singlet.miviro")
        Ui.Run(Sub() Ui.MainForm.RayTrace.PerformClick())
        Dim dialog = Ui.Run(Function() Global.MIVIRO.My.MyProject.Forms.RayTraceDialog)
        Dim text As String = Nothing
        Ui.Dialogs.Enqueue(Sub(w) w.BeginInvoke(Sub()
                                                    text = Listing(w, "RayMemoClip", 1)
                                                    w.Close()
                                                End Sub))
        Ui.Run(Sub()
                   dialog.RayObjY.Text = "0" : dialog.RayRefY.Text = "0.7" : dialog.RayRefX.Text = "0" : dialog.WaveNbr.Text = "2"
                   dialog.ExeButton.PerformClick()
                   dialog.CloseButton.PerformClick()
               End Sub)
        Dim n = {1, NBK7(0.48613), 1}
        For k = 1 To 2
            Dim angles = Numbers(Row(text, CStr(k)))
            Dim incident = angles(7) * Math.PI / 180
            Assert.Equal(Math.Asin(n(k - 1) / n(k) * Math.Sin(incident)) * 180 / Math.PI, angles(8), 4)
        Next
    End Sub

    ''' <summary>
    ''' The aberration listing (Rout's text for the field figures that Report A works out) holds the
    ''' chief-ray table in columns: each row is the field and one number per heading, the image
    ''' height as traced.
    ''' </summary>
    <Fact>
    Public Sub ReportAListingKeepsTheChiefRayColumnsApart()
        Ui.OpenLens("Lenses/files-singlet.miviro")
        Ui.Run(Sub() Ui.MainForm.Mnu_GraphFanSpd.PerformClick())
        Ui.Settle()
        Ui.Run(Sub() Global.MIVIRO.My.MyProject.Forms.GraphReport.Close())
        Dim text = Ui.Run(Function() Listing(Rout, "LongClip", 1))
        Dim values = Numbers(Row(text, "1.00"))
        Assert.Equal(6 + Nwave, values.Length)
        Assert.Equal(1.0, values(0))
        Assert.Equal(Ui.Run(Function() Global.MIVIRO.ComAnalysis.PLColor(1, 1)), values(2), 6)
    End Sub

    ''' <summary>Tools › Surface sag lists z = c r² / (1 + √(1 − c² r²)) of a sphere, with r² = x² + y².</summary>
    <Fact>
    Public Sub SagListingOfASphere()
        Ui.OpenLens("Lenses/listings-singlet.miviro")
        Ui.Run(Sub() Ui.MainForm.MenuSag.PerformClick())
        Ui.Run(Sub()
                   Dim box = Global.MIVIRO.My.MyProject.Forms.SagBox
                   box.SurfNbrBox.Text = "2" : box.Ybox.Text = "8" : box.Xbox.Text = "3" : box.NsagStepBox.Text = "4"
                   box.ExeButton.PerformClick()
               End Sub)
        Ui.Settle()
        Assert.Equal("Sag Values", Ui.Run(Function() Rout.Text))
        Dim text = Ui.Run(Function() Listing(Rout, "SagValueClip", 1))
        Ui.Run(Sub() Rout.Close())
        Dim c = -1 / 80.0
        For k = 0 To 4
            Dim r2 = (2.0 * k) ^ 2 + 3 ^ 2
            Dim values = Numbers(Row(text, CStr(k)))
            Assert.Equal(2.0 * k, values(1), 6)
            Assert.Equal(c * r2 / (1 + Math.Sqrt(1 - c ^ 2 * r2)), values(3), 6)
        Next
    End Sub

    ''' <summary>Showing the sag listing leaves the clipboard as it was, and a trial user's Copy of it is refused.</summary>
    <Fact>
    Public Sub SagListingLeavesTheClipboardAlone()
        Ui.OpenLens("Lenses/listings-singlet.miviro")
        Ui.Run(Sub() My.Computer.Clipboard.SetText("kept"))
        Ui.Run(Sub() Ui.MainForm.MenuSag.PerformClick())
        Ui.Run(Sub() Global.MIVIRO.My.MyProject.Forms.SagBox.ExeButton.PerformClick())
        Ui.Settle()
        Ui.Run(Sub() Rout.Copy.PerformClick())
        Ui.Run(Sub() Rout.Close())
        Assert.Equal("'Copy' does not work for unregistered user.", Ui.Messages.Last())
        Assert.Equal("kept", Ui.Run(Function() My.Computer.Clipboard.GetText()))
    End Sub

    ''' <summary>
    ''' Copy in the lens-data window puts the surface table on the clipboard; a trial user's Copy of the
    ''' other listings is refused and leaves the clipboard as it was.
    ''' </summary>
    <Fact>
    Public Sub CopyOfTheListings()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/listings-triplet.miviro")
        Ui.Run(Sub() main.LensListButton.PerformClick())
        Ui.Settle()
        Assert.Equal("Lens Data", Ui.Run(Function() Rout.Text))
        Ui.Run(Sub() Rout.Copy.PerformClick())
        Dim copied = Ui.Run(Function() My.Computer.Clipboard.GetText())
        Ui.Run(Sub() Rout.Close())
        Assert.StartsWith("Triplet at a finite conjugate", copied)
        Assert.Equal(New Double() {5, 120, 3, 1.6204}, Numbers(Row(copied, "5")).Take(4).ToArray())
        Assert.Equal("Copied to clipboard." & vbCrLf, Ui.Messages.Last())

        Ui.Run(Sub() main.ParaxialTrace.PerformClick())
        Ui.Run(Sub() Rout.Copy.PerformClick())
        Ui.Run(Sub() Rout.Close())
        Assert.Equal("'Copy' does not work for unregistered user.", Ui.Messages.Last())
        Assert.Equal(copied, Ui.Run(Function() My.Computer.Clipboard.GetText()))
    End Sub
End Class
