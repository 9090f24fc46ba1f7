Imports System.Reflection
Imports MIVIRO.DEFINI
Imports MIVIRO.ComAnalysis

''' <summary>
''' Edit › Paraxial setup, Evaluation conditions, Lens scaling and Graph scales, and File › System settings,
''' driven as a user does: the boxes get their keys one by one (the program's own KeyPress handlers edit the
''' text and take Enter), buttons and menu items are clicked. Expected figures come from a paraxial y-nu trace
''' and the glass maker's Sellmeier formula written out here.
''' </summary>
Public Class SetupTests
    ' Cooke triplet of Lenses/cooke.miviro: radii, gaps after each surface and indices after each surface.
    Private Shared ReadOnly CookeR As Double() = {0, 21.25, -158.65, -20.25, 19.7, 141.25, -17.285}
    Private Shared ReadOnly CookeT As Double() = {0, 2.0, 4.9, 1.0, 4.2, 2.25, 0}
    Private Shared ReadOnly CookeN As Double() = {1, 1.6204, 1, 1.62, 1, 1.6204, 1}
    ' Indices of the doublet's file (N-BK7, F2) at its one wavelength.
    Private Shared ReadOnly DoubletN As Double() = {1, 1.5168, 1.62004, 1}

    ''' <summary>Paraxial y-nu trace through surfaces first..last; gives y and u after the last refraction.</summary>
    Private Shared Function Trace(r As Double(), t As Double(), n As Double(), first As Integer, last As Integer, y As Double, u As Double, n0 As Double) As Double()
        For i = first To last
            Dim c = If(r(i) = 0, 0, 1 / r(i))
            u = (n0 * u - y * c * (n(i) - n0)) / n(i)
            n0 = n(i)
            If i < last Then y += t(i) * u
        Next
        Return {y, u}
    End Function

    ''' <summary>Focal length: a ray parallel to the axis at height 1 leaves with slope -1/f.</summary>
    Private Shared Function Efl(r As Double(), t As Double(), n As Double()) As Double
        Return -1 / Trace(r, t, n, 1, r.Length - 1, 1, 0, 1)(1)
    End Function

    ''' <summary>Types into a box as a user does: it gets the focus, then each character reaches its KeyPress handler.</summary>
    Private Shared Sub Key(ByVal box As Control, ByVal text As String)
        Dim press = GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic)
        box.Focus()
        For Each c As Char In text
            press.Invoke(box, New Object() {New KeyPressEventArgs(c)})
        Next
    End Sub

    ''' <summary>Starts a menu item whose window is modal and gives back that window once shown; steps then go through Ui.Run.</summary>
    Private Shared Function OpenModal(ByVal item As ToolStripMenuItem) As Form
        ' Under Mono a dialog closed by a step returns from ShowDialog only after later messages; shown again
        ' before that, it says it is still modal. A user's next click comes after it has returned.
        Assert.True(returned.WaitOne(30000), "the dialog opened before did not return")
        returned.Reset()
        Dim shown As Form = Nothing
        Dim ready As New Threading.ManualResetEvent(False)
        Ui.Dialogs.Enqueue(Sub(f)
                               shown = f
                               ready.Set()
                           End Sub)
        Ui.MainForm.BeginInvoke(New Action(Sub()
                                               Try
                                                   item.PerformClick()
                                               Finally
                                                   returned.Set()
                                               End Try
                                           End Sub))
        Assert.True(ready.WaitOne(30000), "the dialog did not open")
        Return shown
    End Function

    Private Shared ReadOnly returned As New Threading.ManualResetEvent(True)

    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().First()
    End Function

    ''' <summary>Edit › Paraxial setup: F-number, stop surface, magnification and object height are taken; the boxes,
    ''' the main window and the lens follow.</summary>
    <Fact>
    Public Sub ParaxialSetupTakesApertureStopMagnificationAndField()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim f = Efl(CookeR, CookeT, CookeN)
        Dim a = Trace(CookeR, CookeT, CookeN, 1, 6, 1, 0, 1), b = Trace(CookeR, CookeT, CookeN, 1, 6, 0, 1, 1)
        ' Object distance d0 for magnification m = 1/u' of a ray leaving the axial object point with slope 1.
        Dim d0 = (1 / -0.5 - b(1)) / a(1)
        Dim d1 = -(a(0) * d0 + b(0)) / (a(1) * d0 + b(1))
        ' Entrance pupil of stop surface 4: a ray crossing the axis there, seen from object space.
        Dim ya = Trace(CookeR, CookeT, CookeN, 1, 3, 1, 0, 1), yb = Trace(CookeR, CookeT, CookeN, 1, 3, 0, 1, 1)
        Dim ent = (yb(0) + CookeT(3) * yb(1)) / (ya(0) + CookeT(3) * ya(1))
        Dim xp = Trace(CookeR, CookeT, CookeN, 4, 6, 0, 1, 1)
        Dim ext = -xp(0) / xp(1)

        Dim p = CType(OpenModal(main.ParaSetOpen), Global.MIVIRO.ParaxialSetup)
        Ui.Run(Sub()
                   Key(p.WorkFnbr, "5" & vbCr)
                   Assert.Equal(f / 10, Val(p.EntBeamRad.Text), 5)
                   Assert.Equal("0.100000", p.ImageNA.Text.Trim())
                   Key(p.AstopNbr, "4" & vbCr)
                   Assert.Equal(ent, Val(p.P_EntPupil.Text), 5)
                   Assert.Equal(ext, Val(p.P_ExitPupil.Text), 5)
                   Key(p.P_SysMag, "-0.5" & vbCr)
                   Assert.Equal(d0, Val(p.P_Obj.Text), 5)
                   Assert.Equal(d1, Val(p.P_Back.Text), 5)
                   Key(p.ObjectHeight, "-10" & vbCr)
                   Assert.Equal("5.000000", p.GaussImHeight.Text.Trim())
                   p.ParaSetButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.False(p.Visible)
                   Assert.Equal(4S, ASTOP)
                   Assert.Equal(d0, Th(0), 6)
                   Assert.Equal(d1, Th(6), 6)
                   Assert.Equal(ent, EntPupil, 6)
                   Assert.Equal(f, SysEFL, 8)
                   Assert.Equal(2S, SysFieldSpec)
                   Assert.Equal("E.F.L:" & f.ToString("0.0000") & "  Work F#:5.0000  Obj High:-10.0000" & vbCrLf & "Mag.:-0.5000  WVL: 0.58756", main.ParaxLabel.Text)
                   Assert.Equal("STP04", main.Lens.Rows(4).HeaderCell.Value)
               End Sub)
    End Sub

    ''' <summary>The paraxial setup refuses an empty stop number, a field of 90 degrees and a magnification that puts
    ''' the object behind the lens; Close then leaves the system as it was.</summary>
    <Fact>
    Public Sub ParaxialSetupRefusesBadEntries()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim before = Ui.Messages.Count
        Dim p = CType(OpenModal(main.ParaSetOpen), Global.MIVIRO.ParaxialSetup)
        Ui.Run(Sub()
                   Key(p.AstopNbr, vbBack & vbCr)
                   Key(p.AstopNbr, "3" & vbCr)
                   Key(p.SemiFieldAngle, "90" & vbCr)
                   Key(p.SemiFieldAngle, vbBack & vbBack & "12" & vbCr)
                   Key(p.P_SysMag, "0.5" & vbCr)
                   Assert.Equal("1.000000E+15", p.P_Obj.Text.Trim())
               End Sub)
        Assert.Equal({"Invalid STOP surface number.", "Field Angle must be less than 90deg.", "Adjust to be Object Distance > 0."}, MessagesSince(before))
        Ui.Run(Sub() p.ParaCloseButton.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(3S, ASTOP)
                   Assert.Equal(20.0, FANG)
                   Assert.Equal(1.0E+15, Th(0))
                   Assert.Equal("", TempText)
               End Sub)
    End Sub

    ''' <summary>Edit › Evaluation conditions: three wavelengths, the third typed into the third box, a weight, wide-angle
    ''' aiming and the reference sphere on the last surface; N-BK7's indices are recomputed for the new wavelengths.</summary>
    <Fact>
    Public Sub EvaluationConditionsRecomputeCatalogIndices()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/setup-doublet.miviro")
        Ui.Run(Sub() main.GeneralCond.PerformClick())
        Ui.Run(Sub()
                   Dim g = Opened(Of Global.MIVIRO.General)()
                   Key(g.NwaveBox, "3" & vbCr)
                   Key(g.WaveLenCombo(2), "0.4358" & vbCr)
                   Key(g.WaveWgtBox(1), "2" & vbCr)
                   g.RayAimingButton1.Checked = True
                   g.RefSphereImgPosBox.SelectedIndex = 1
                   g.SetteiButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.Empty(Application.OpenForms.OfType(Of Global.MIVIRO.General)())
                   Assert.Equal(3S, Nwave)
                   Assert.Equal({0.58756, 0.48613, 0.4358}, {WaveLen(1), WaveLen(2), WaveLen(3)})
                   Assert.Equal({1.0, 2.0, 1.0}, {WaveWgt(1), WaveWgt(2), WaveWgt(3)})
                   Assert.Equal(1S, RayAiming)
                   Assert.Equal(1S, IRefSphereImgPos)
                   For k = 1 To 3
                       Assert.Equal(NBK7(WaveLen(k)), Rn(1, k), 10)
                   Next
                   Assert.Equal(NBK7(0.4358).ToString("0.000000"), main.Lens.Item(5 + 3, 1).Value.ToString().Trim())
               End Sub)
    End Sub

    ''' <summary>Evaluation conditions refuse a sixth wavelength, an empty wavelength box and a repeated wavelength, and
    ''' keep the old conditions.</summary>
    <Fact>
    Public Sub EvaluationConditionsRefuseBadEntries()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/setup-doublet.miviro")
        Ui.Run(Sub() main.GeneralCond.PerformClick())
        Dim before = Ui.Messages.Count
        Ui.Run(Sub()
                   Dim g = Opened(Of Global.MIVIRO.General)()
                   Key(g.NwaveBox, "6" & vbCr)
                   g.SetteiButton.PerformClick()
                   Key(g.NwaveBox, vbBack & vbBack & "3" & vbCr)
                   Key(g.WaveLenCombo(2), vbBack & vbCr)
                   g.SetteiButton.PerformClick()
                   Key(g.WaveLenCombo(2), "0.48613" & vbCr)
                   g.SetteiButton.PerformClick()
                   Assert.True(g.Visible)
                   g.CancelButton_Renamed.PerformClick()
               End Sub)
        Assert.Equal({"Input value is invalid. " & vbCrLf & "Number of Wavelengths should be >=1 and <=5.", "Wavelength should be >=0.0", "Duplicate wavelength"}, MessagesSince(before))
        Ui.Run(Sub()
                   Assert.Equal(1S, Nwave)
                   Assert.Equal(0.65627, WaveLen(3))
                   Assert.Equal(1.5168, Rn(1, 1))
               End Sub)
    End Sub

    ''' <summary>Edit › Lens scaling: to a focal length of 50, then by a factor of 2; the new radii and thicknesses in the
    ''' grid, traced here, give that focal length.</summary>
    <Fact>
    Public Sub ScalingGivesTheAskedFocalLength()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/setup-doublet.miviro")
        Dim traced = Function()
                         Dim r(3), t(3) As Double
                         For j = 1 To 3
                             r(j) = Val(main.Lens.Item(0, j).Value)
                             t(j) = Val(main.Lens.Item(2, j).Value)
                         Next
                         Return Efl(r, t, DoubletN)
                     End Function
        Dim before = Ui.Messages.Count
        Ui.Run(Sub() main.EflScaling.PerformClick())
        Ui.Run(Sub()
                   Dim c = Opened(Of Global.MIVIRO.Chousei)()
                   Key(c.Ctarget, "50" & vbCr)
                   c.ExeUpdButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.Empty(Application.OpenForms.OfType(Of Global.MIVIRO.Chousei)())
                   Assert.Equal(50.0, traced(), 5)
                   Assert.Equal(50.0, SysEFL, 8)
                   Assert.Equal(97.0, Th(3))
               End Sub)
        Ui.Run(Sub() main.FactorScaling.PerformClick())
        Ui.Run(Sub()
                   Dim c = Opened(Of Global.MIVIRO.Chousei)()
                   Key(c.Ctarget, "2" & vbCr)
                   c.ExeUpdButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.Equal(100.0, traced(), 4)
                   Assert.Equal(100.0, SysEFL, 8)
               End Sub)
        Assert.Equal({"Lens data updated", "Lens data updated"}, MessagesSince(before))
    End Sub

    ''' <summary>Both scaling buttons check the target against the focal length of the surfaces now named, not of
    ''' those an earlier run left: surfaces 2-3 (negative) tried at -50, then the whole lens (positive) updated to 50.</summary>
    <Fact>
    Public Sub ScalingButtonsCheckTheNamedSurfaces()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/setup-doublet.miviro")
        Dim before = Ui.Messages.Count
        Ui.Run(Sub() main.EflScaling.PerformClick())
        Ui.Run(Sub()
                   Dim c = Opened(Of Global.MIVIRO.Chousei)()
                   Key(c.StartNbr, "2")
                   Key(c.Ctarget, "-50")
                   c.ExecButton.Focus()
                   c.ExecButton.PerformClick()
                   Key(c.StartNbr, "1")
                   Key(c.Ctarget, "50")
                   c.ExeUpdButton.Focus()
                   c.ExeUpdButton.PerformClick()
               End Sub)
        Assert.Equal({"Lens data updated"}, MessagesSince(before))
        Assert.Equal(50.0, Ui.Run(Function() SysEFL), 8)
    End Sub

    ''' <summary>Scaling refuses a focal length of the other sign, a factor of zero and a surface range that runs
    ''' backwards, and leaves the lens as it was.</summary>
    <Fact>
    Public Sub ScalingRefusesBadTargets()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/setup-doublet.miviro")
        Dim before = Ui.Messages.Count
        Ui.Run(Sub() main.EflScaling.PerformClick())
        Ui.Run(Sub()
                   Dim c = Opened(Of Global.MIVIRO.Chousei)()
                   Key(c.Ctarget, "-50" & vbCr)
                   c.Shuryou.PerformClick()
               End Sub)
        Ui.Run(Sub() main.FactorScaling.PerformClick())
        Ui.Run(Sub()
                   Dim c = Opened(Of Global.MIVIRO.Chousei)()
                   Key(c.Ctarget, "0" & vbCr)
                   Key(c.StartNbr, "3" & vbCr)
                   c.ExeUpdButton.PerformClick()
                   c.Shuryou.PerformClick()
               End Sub)
        Assert.Equal({"Invalid entry.", "Invalid entry.", "Invalid surface number.", "Invalid surface Number."}, MessagesSince(before))
        Ui.Run(Sub()
                   Assert.Equal(1 / 61.47, cv(1), 12)
                   Assert.Equal(6.0, Th(1))
                   Assert.Equal("61.470000", main.Lens.Item(0, 1).Value.ToString().Trim())
               End Sub)
    End Sub

    ''' <summary>Edit › Graph scales: a scale set there stays fixed when the longitudinal aberration graph is drawn (a
    ''' zero one is chosen by the graph), and it is kept in the lens file.</summary>
    <Fact>
    Public Sub GraphScalesAreUsedAndKept()
        Dim main = Ui.MainForm
        Dim copy = Path.Combine(Path.GetTempPath(), "setup-scales.miviro")
        File.Copy("Lenses/setup-doublet.miviro", copy, True)
        Ui.OpenLens(copy)
        Ui.Run(Sub() main.AbeScale.PerformClick())
        Ui.Run(Sub()
                   Dim o = Opened(Of Global.MIVIRO.AbeDrawOption)()
                   Key(o.SAscaleBox, "0.5" & vbCr)
                   Key(o.ASTscaleBox, "0" & vbCr)
                   Key(o.SpotScaleBox, "0.02" & vbCr)
                   o.ExeButton.PerformClick()
               End Sub)
        Ui.Run(Sub() main.LongiAbe.PerformClick())
        Ui.Run(Sub() Opened(Of Global.MIVIRO.RayEval3)().GraphOut.PerformClick())
        Ui.Settle()
        Ui.Run(Sub()
                   Assert.Equal(0.5, SAscaleV)
                   Assert.True(ASTscaleV > 0)
                   Opened(Of Global.MIVIRO.AbeDrawG2)().Close()
                   Opened(Of Global.MIVIRO.RayEval3)().Close()
                   main.Menu_Wsave(4).PerformClick()
               End Sub)
        Assert.Contains(File.ReadAllLines(copy), Function(l) l.StartsWith("GRS1") AndAlso l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1) = "0.5")
        Ui.Run(Sub() SAscaleV = 0)
        Ui.OpenLens(copy)
        Ui.Run(Sub() main.AbeScale.PerformClick())
        Ui.Run(Sub()
                   Dim o = Opened(Of Global.MIVIRO.AbeDrawOption)()
                   Assert.Equal("0.500000", o.SAscaleBox.Text.Trim())
                   Assert.Equal("0.020000", o.SpotScaleBox.Text.Trim())
                   o.CloseButton.PerformClick()
               End Sub)
        File.Delete(copy)
    End Sub

    ''' <summary>File › System settings refuses a trial user's changes; what a trial user does change, such as where a
    ''' dialog stands, is written by IniSave at the end and read back by IniSet at the next start.</summary>
    <Fact>
    Public Sub SystemSettingsOfATrialUser()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim before = Ui.Messages.Count
        Dim diffNoteWas = Ui.Run(Function() DiffNote), iterationsWere = Ui.Run(Function() NM_ItMaxDefault)
        Ui.Run(Sub() main.SysDefault(6).PerformClick())
        Ui.Run(Sub()
                   Dim s = Opened(Of Global.MIVIRO.SystemSet)()
                   s.DiffNoteCheck.Checked = Not s.DiffNoteCheck.Checked
                   Key(s.NMItersDefaultBox, "55" & vbCr)
                   s.Settei.PerformClick()
                   Assert.True(s.Visible)
                   s.Cancel.PerformClick()
               End Sub)
        Assert.Equal({"Not available for unregistered user."}, MessagesSince(before))
        Ui.Run(Sub()
                   Assert.Equal(diffNoteWas, DiffNote)
                   Assert.Equal(iterationsWere, NM_ItMaxDefault)
               End Sub)

        Dim p = CType(OpenModal(main.ParaSetOpen), Global.MIVIRO.ParaxialSetup)
        Dim offset = Ui.Run(Function()
                                p.Left += 40
                                p.ParaCloseButton.PerformClick()
                                Return p.Left - main.Left
                            End Function)
        Try
            Ui.Run(Sub()
                       Assert.Equal(offset, OutPSX)
                       IniSave()
                       OutPSX = 0
                       IniSet()
                       Assert.Equal(offset, OutPSX)
                   End Sub)
        Finally
            File.Delete("Noss.nss")
        End Try
    End Sub
End Class
