Imports MIVIRO.DEFINI
Imports MIVIRO.ComAnalysis

''' <summary>
''' Evaluate › Wavefront map, Spot diagram, PSF and MTF on two plano-convex N-BK7 singlets made and
''' saved with the program (f 100 mm, stop on the curved first surface, image plane at the paraxial
''' focus): eval-slow at F/20, close to diffraction-limited, and eval-fast at F/4, which is not. The
''' figures are checked against the exact trace below (Snell's law at the sphere and at the plane).
''' </summary>
Public Class EvaluationTests
    Private Const Nd As Double = 1.5168, R1 As Double = 51.68, T1 As Double = 3.0, Back As Double = 98.0221519
    Private Const Wave As Double = 0.00058756      ' mm, the d line, the lenses' only wavelength

    Private Shared ReadOnly Property Dialog As Global.MIVIRO.RayEval1
        Get
            Return Global.MIVIRO.My.MyProject.Forms.RayEval1
        End Get
    End Property

    <Fact>
    Public Sub WavefrontMapOfTheSlowSingletFollowsTheExactTrace()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Try
            ' Evaluate › Ray aberration numbers first, as after the program's start when no reference
            ' sphere has been taken yet: the map after it must take its own.
            Ui.Run(Sub() SphereEX = 0)
            Ui.Dialogs.Enqueue(Sub(listing) listing.Close())
            Ui.Run(Sub() Ui.MainForm.RayAbeForObj.PerformClick())
            Ui.Run(Sub()
                       Dim fan = Global.MIVIRO.My.MyProject.Forms.RayEval2
                       fan.RayObjY(0).Text = "0"
                       fan.ExeButton.PerformClick()
                       fan.CloseButton.PerformClick()
                   End Sub)
            Evaluate(Ui.MainForm.OPDmap, Sub(d)
                                             d.RayObjY.Text = "0" : d.Parm1Box.Text = "0"   ' on axis, at focus
                                             d.OptionButton(2).Checked = True               ' 64 x 64 pupil grid
                                         End Sub)
            Ui.Settle()
            Dim w = Pupil(64, 2.5).Select(Function(p) Opd(p(0), p(1), 0)).ToArray()
            Assert.Equal(Math.Abs(Opd(2.5, 0, 0)), Ui.Run(Function() PVopd), 0.0001)  ' 0.018 waves of spherical aberration
            Assert.Equal(Math.Sqrt(w.Average(Function(v) (v - w.Average()) ^ 2)), Ui.Run(Function() WvfRms) / Wave, 0.00005)
            CloseWindows()
            ' Half a millimetre of focus shift adds about 0.27 waves. The program's reference sphere
            ' differs from this one by a term in shift^2 NA^2 / 2R, 1 % of it here.
            Evaluate(Ui.MainForm.OPDmap, Sub(d) d.Parm1Box.Text = "0.5")
            Ui.Settle()
            Assert.InRange(Ui.Run(Function() PVopd) / Math.Abs(Opd(2.5, 0, 0.5)), 0.98, 1.02)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SpotRadiusOfTheFastSingletIsTheRmsOfTheTracedRays()
        Ui.OpenLens("Lenses/eval-fast.miviro")
        Try
            Evaluate(Ui.MainForm.SingleSpot, Sub(d)
                                                 d.RayObjY.Text = "1"                 ' the full field, 2 degrees
                                                 d.OptionButton(0).Checked = True     ' 16 x 16 pupil grid
                                             End Sub)
            Dim hits = Pupil(16, 12.5).Select(Function(p) Trace(p(0), p(1), 2 * Math.PI / 180)).ToArray()
            Dim cx = hits.Average(Function(h) h(0)), cy = hits.Average(Function(h) h(1))
            Dim rms = Math.Sqrt(hits.Average(Function(h) (h(0) - cx) ^ 2 + (h(1) - cy) ^ 2))   ' 0.130 mm
            Assert.Equal(rms, CDbl(Ui.Run(Function() SPDR(0))), 0.00000001)
            Assert.Equal(0.61 * Wave / (12.5 / 100), CDbl(Ui.Run(Function() DiffLimit(1))), 0.00000001)   ' the Airy disc
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PsfOfTheSlowSingletPeaksAtTheCentreAtItsStrehlRatio()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Try
            Evaluate(Ui.MainForm.PSF, Sub(d)
                                          d.RayObjY.Text = "0"
                                          d.OptionButton(1).Checked = True            ' 32 x 32 pupil grid
                                      End Sub)
            ' The peak, relative to the same pupil without aberration, is |mean of exp(2 pi i W)|^2.
            Dim phase = Pupil(32, 2.5).Select(Function(p) 2 * Math.PI * Opd(p(0), p(1), 0)).ToArray()
            Dim strehl = phase.Average(Function(v) Math.Cos(v)) ^ 2 + phase.Average(Function(v) Math.Sin(v)) ^ 2
            Ui.Run(Sub()
                       Dim k = Enumerable.Range(1, NOBS).OrderByDescending(Function(i) Ydata(i)).First()
                       Assert.Equal(0, Xdata(k), 0.000000001)
                       Assert.Equal(0, Xdatb(k), 0.000000001)
                       Assert.Equal(strehl, Ydata(k), 0.0001)                         ' 0.9988
                   End Sub)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MtfOfTheSlowSingletFollowsTheDiffractionLimit()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Try
            ' As after the program's start: no MTF run yet, no pupil grid taken.
            Ui.Run(Sub()
                       iCheckOPD = 0
                       NpupilDev = 0
                   End Sub)
            Evaluate(Ui.MainForm.MultiMTF, AddressOf OnAxisTo60PerMm)
            Dim cutoff = 2 * (2.5 / 100) / Wave                                   ' 85.1 lp/mm
            For Each k In {2, 5}                                                   ' 20 and 50 lp/mm
                Dim phi = Math.Acos(10 * k / cutoff)
                Dim ideal = 2 / Math.PI * (phi - Math.Cos(phi) * Math.Sin(phi))
                Assert.Equal(ideal, Ui.Run(Function() MMTFG(1, 1, k)), 0.003)      ' tangential
                Assert.Equal(ideal, Ui.Run(Function() MMTFG(1, 2, k)), 0.003)      ' sagittal
            Next
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MtfRunAgainAfterAGeometricFallbackTakesTheChosenPupilGrid()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Try
            ' A P-V limit below the lens's 0.018 waves: the field falls back to the geometric MTF.
            Evaluate(Ui.MainForm.MultiMTF, Sub(d)
                                               OnAxisTo60PerMm(d)
                                               d.Arg2Box.Text = "0.001"
                                           End Sub)
            Assert.Equal(1S, Ui.Run(Function() MMTFtyp(1)))
            ' Closing the result window brings the dialog back; run again with a 16 x 16 grid and a wide limit.
            Ui.Run(Sub() Application.OpenForms("RoutG")?.Close())
            Assert.True(Ui.Run(Function() Dialog.Visible))
            Ui.Run(Sub()
                       Dialog.OptionButton(0).Checked = True
                       Dialog.Arg2Box.Text = "10"
                       Dialog.ExeButton.PerformClick()
                   End Sub)
            Assert.Equal(2S, Ui.Run(Function() MMTFtyp(1)))
            Assert.Equal(16S, Ui.Run(Function() mmNPupilDev))
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>
    ''' At 25 degrees the geometric MTF's meridional cutoff 2NA/wave cos^3 (63 lp/mm) lies below the sagittal
    ''' 2NA/wave cos (77 lp/mm): each averaged curve ends at its own.
    ''' </summary>
    <Fact>
    Public Sub GeometricMtfOffAxisEndsEachCurveAtItsCutoff()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Try
            Evaluate(Ui.MainForm.MultiMTF, Sub(d)
                                               For Each tb In New TextBox() {d.RayObjY, d.RayObjX, d.RayObjZ, d.RayObjY4, d.RayObjY5}
                                                   tb.Text = "12.5"                        ' 12.5 x 2 degrees
                                               Next
                                               d.Num2Box.Text = "80"
                                               d.Num3Box.Text = "10"
                                           End Sub)
            Assert.Equal(1S, Ui.Run(Function() MMTFtyp(1)))
            Assert.Equal(0.0, Ui.Run(Function() MMTFG(1, 1, 7)))                   ' 70 lp/mm
            Assert.NotEqual(0.0, Ui.Run(Function() MMTFG(1, 2, 7)))
            Assert.Equal(0.0, Ui.Run(Function() MMTFG(1, 2, 8)))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub EvaluationDialogRefusesWhatItCannotRun()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Dim main = Ui.MainForm
        Dim cutoff = (2 * (2.5 / 100) / Wave).ToString("F2")
        Dim refused = Sub(item As ToolStripMenuItem, fill As Action(Of Global.MIVIRO.RayEval1), message As String)
                          Dim seen = Ui.Messages.Count
                          Try
                              Evaluate(item, fill)
                              Assert.StartsWith(message, Ui.Messages.Skip(seen).Single())
                              Assert.True(Ui.Run(Function() Dialog.Visible))
                          Finally
                              CloseWindows()
                          End Try
                      End Sub
        Try
            refused(main.OPDmap, Sub(d) d.SPDwaveNbrBox.Text = "0", "Invalid Wavelength Number")
            refused(main.SingleSpot, Sub(d) d.RayObjY.Text = "45", "Field Angle must be less than 90deg.")   ' 45 x 2 degrees
            refused(main.MultiMTF, Sub(d) d.Num2Box.Text = "90", "'Max Frequency' exceeds 'Cutoff Frequency'(2NA/wv1=" & cutoff & ").")
            refused(main.MultiMTF, Sub(d)
                                       d.Num2Box.Text = "60"
                                       d.Num3Box.Text = "2"
                                   End Sub, "Arrange the 'Max Frequency' or 'Frequency Interval'")
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub EvaluationDialogRefusesAFrequencyIntervalTooFineForTwentySteps()
        Ui.OpenLens("Lenses/eval-slow.miviro")
        Dim seen = Ui.Messages.Count
        Try
            ' 60 / 0.001 steps: far over the limit of 20, and over what a Short holds.
            Evaluate(Ui.MainForm.MultiMTF, Sub(d)
                                               d.Num2Box.Text = "60"
                                               d.Num3Box.Text = "0.001"
                                           End Sub)
            Assert.StartsWith("Arrange the 'Max Frequency' or 'Frequency Interval'", Ui.Messages.Skip(seen).Single())
            Assert.True(Ui.Run(Function() Dialog.Visible))
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>An Evaluate menu item, its dialog filled in, then Execute.</summary>
    Private Shared Sub Evaluate(ByVal item As ToolStripMenuItem, ByVal fill As Action(Of Global.MIVIRO.RayEval1))
        Ui.Run(Sub() item.PerformClick())
        Ui.Run(Sub() fill(Dialog))
        Ui.Run(Sub() Dialog.ExeButton.PerformClick())
    End Sub

    ''' <summary>The multi-field MTF dialog filled for the axis alone, up to 60 lp/mm in steps of 10.</summary>
    Private Shared Sub OnAxisTo60PerMm(ByVal d As Global.MIVIRO.RayEval1)
        For Each tb In New TextBox() {d.RayObjY, d.RayObjX, d.RayObjZ, d.RayObjY4, d.RayObjY5}
            tb.Text = "0"
        Next
        d.Num2Box.Text = "60"
        d.Num3Box.Text = "10"
    End Sub

    ''' <summary>Closes the result windows, then the dialog, which enables the main window again.</summary>
    Private Shared Sub CloseWindows()
        For Each name In {"AspG2", "AspG", "RoutG", "RayEval1"}
            Ui.Run(Sub() Application.OpenForms(name)?.Close())
        Next
    End Sub

    ''' <summary>Closes the windows, then the lens editor without saving, so that no lens is left open.</summary>
    Private Shared Sub CloseAll()
        CloseWindows()
        If Ui.Run(Function() EditOpen) = 0 Then Return
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.Run(Sub() Ui.MainForm.EditClose.PerformClick())
        Assert.Equal(0S, Ui.Run(Function() EditOpen))
    End Sub

    ''' <summary>Centres of the cells of an n x n grid that lie in the disc of radius r.</summary>
    Private Shared Function Pupil(ByVal n As Integer, ByVal r As Double) As IEnumerable(Of Double())
        Dim s = 2 * r / n
        Return From i In Enumerable.Range(0, n) From j In Enumerable.Range(0, n)
               Let x = (j + 0.5) * s - r, y = (i + 0.5) * s - r
               Where x * x + y * y <= r * r Select New Double() {x, y}
    End Function

    ''' <summary>
    ''' The ray that meets surface 1 at (x, y) at the field angle a (radians), traced onto the image
    ''' plane moved dz from the lens file's: its x and y there and, for a = 0, its optical path from
    ''' the plane z = -1 to the sphere of radius 100 (the exit pupil's distance) about the axial image point.
    ''' </summary>
    Private Shared Function Trace(ByVal x As Double, ByVal y As Double, ByVal a As Double, Optional ByVal dz As Double = 0) As Double()
        Dim z = R1 - Math.Sqrt(R1 * R1 - x * x - y * y)
        Dim d = Refract({0, Math.Sin(a), Math.Cos(a)}, {x / R1, y / R1, z / R1 - 1}, 1 / Nd)
        Dim s = (T1 - z) / d(2)
        x += s * d(0)
        y += s * d(1)
        Dim path = 1 + z + Nd * s
        d = Refract(d, {0, 0, 1}, Nd)
        Dim b = x * d(0) + y * d(1) - (Back + dz) * d(2)
        path += -b - Math.Sqrt(b * b - (x * x + y * y + (Back + dz) ^ 2 - 100 ^ 2))
        s = (Back + dz) / d(2)
        Return {x + s * d(0), y + s * d(1), path}
    End Function

    ''' <summary>Wavefront aberration of the axial beam at (x, y) on surface 1, in waves.</summary>
    Private Shared Function Opd(ByVal x As Double, ByVal y As Double, ByVal dz As Double) As Double
        Return (Trace(x, y, 0, dz)(2) - Trace(0, 0, 0, dz)(2)) / Wave
    End Function

    Private Shared Function Refract(ByVal d As Double(), ByVal n As Double(), ByVal mu As Double) As Double()
        Dim c = -(d(0) * n(0) + d(1) * n(1) + d(2) * n(2))
        If c < 0 Then
            n = {-n(0), -n(1), -n(2)}
            c = -c
        End If
        Dim k = mu * c - Math.Sqrt(1 - mu * mu * (1 - c * c))
        Return {mu * d(0) + k * n(0), mu * d(1) + k * n(1), mu * d(2) + k * n(2)}
    End Function
End Class
