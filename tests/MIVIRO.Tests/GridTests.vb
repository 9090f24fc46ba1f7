Imports System.Reflection
Imports MIVIRO.DEFINI
Imports Analysis = MIVIRO.ComAnalysis

''' <summary>
''' The Lens grid: typed radius, thickness and glass names (catalogue lookup, user and unknown glass),
''' the row buttons with the trial's surface limit, and the right-click options per surface.
''' </summary>
Public Class GridTests
    Implements IDisposable

    Private ReadOnly main As Global.MIVIRO.MIVIRO = Ui.MainForm

    ' Cooke triplet of Lenses/cooke.miviro: radii, thicknesses, index after each surface (RIN), and the
    ' axial ray height at surface 1 (APERT, object at infinity: 1E+15).
    Private Shared ReadOnly CookeR As Double() = {0, 21.25, -158.65, -20.25, 19.7, 141.25, -17.285}
    Private Shared ReadOnly CookeT As Double() = {1.0E+15, 2.0, 4.9, 1.0, 4.2, 2.25, 43.0}
    Private Shared ReadOnly CookeN As Double() = {1, 1.6204, 1, 1.62, 1, 1.6204, 1}
    Private Const CookeY1 As Double = 6.0

    <Fact>
    Public Sub TypedRadiusThicknessAndCatalogueGlassAreTaken()
        ' A one-wavelength lens first: the three-wavelength lens opened next has its own typeable columns.
        Ui.OpenLens("Lenses/cooke.miviro")
        Ui.OpenLens("Lenses/grid-triplet3.miviro")
        TypeInto(0, 2, "-30.5{ENTER}")
        TypeInto(2, 4, "5.5{ENTER}")
        TypeInto(4, 3, "n-bk7{ENTER}")
        TypeInto(4, 5, "S-BSL7{ENTER}")
        ' A typed clear aperture becomes the user's; a negative one is refused and the value put back.
        TypeInto(9, 1, "5{ENTER}")
        TypeInto(9, 1, "-3{ENTER}")
        Assert.Contains("Aperture radius must be positive. It is back to the original.", Ui.Messages)
        Ui.Run(Sub()
                   Assert.Equal(5.0, Uclap(1)) : Assert.Equal(5.0, Clap(1))
                   Assert.Equal("5.000000", Cell(9, 1)) : Assert.Equal("U   ", Cell(10, 1))
               End Sub)
        Ui.Run(Sub()
                   Assert.Equal(-30.5, Rd(2)) : Assert.Equal(1 / -30.5, cv(2), 15)
                   Assert.Equal("-30.500000", Cell(0, 2))
                   Assert.Equal(5.5, Th(4)) : Assert.Equal("5.500000", Cell(2, 4))
                   Assert.Equal("N-BK7", GLname(3)) : Assert.Equal("N-BK7", Cell(4, 3))
                   Assert.Equal("S-BSL7", GLname(5))
                   Dim lambda As Double() = {0.58756, 0.48613, 0.65627}
                   For w = 1 To 3
                       ' Schott N-BK7 and Ohara S-BSL7, Sellmeier coefficients as the makers publish them.
                       Dim bk7 = NBK7(lambda(w - 1))
                       Dim bsl7 = Sellmeier(lambda(w - 1), 1.1515019, 0.118583612, 1.26301359, 0.010598413, -0.011822519, 129.617662)
                       Assert.Equal(bk7, Rn(3, w), 7) : Assert.Equal(bk7.ToString("0.000000"), Cell(5 + w, 3))
                       Assert.Equal(bsl7, Rn(5, w), 7) : Assert.Equal(bsl7.ToString("0.000000"), Cell(5 + w, 5))
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub GlassNamesOutsideTheCataloguesAreAnswered()
        Ui.OpenLens("Lenses/cooke.miviro")
        ' An unknown name is refused with a message and the previous glass is put back.
        TypeInto(4, 3, "XYZ99{ENTER}")
        Assert.Contains("The specified name is not found in glass catalog. It is back to the original.", Ui.Messages)
        Ui.Run(Sub()
                   Assert.Equal("F2", GLname(3)) : Assert.Equal("F2", Cell(4, 3))
                   Assert.Equal(1.62, Rn(3, 1))
               End Sub)
        ' A name beginning with "_" is a user glass: UserRnInput takes its index.
        Ui.Dialogs.Enqueue(Sub(f)
                               Dim d = CType(f, Global.MIVIRO.UserRnInput)
                               d.Rn1box.Text = "1.7"
                               d.SetteiButton.PerformClick()
                           End Sub)
        TypeInto(4, 3, "+-MINE{ENTER}")
        Ui.Run(Sub()
                   Assert.Equal("_MINE", GLname(3)) : Assert.Equal("_MINE", Cell(4, 3))
                   Assert.Equal(1.7, Rn(3, 1)) : Assert.Equal("1.700000", Cell(6, 3))
               End Sub)
    End Sub

    <Fact>
    Public Sub SolvesSetTheCurvatureAndThicknessTheyPromise()
        Ui.OpenLens("Lenses/cooke.miviro")
        ' Right-click on the marker beside the radius of surface 6: curvature solve for the exit angle.
        RightClick(1, 6, main.MnuCvSolve)
        SetSolve("-0.12")
        ' Then the thickness solve that puts the axial ray on the axis at the next surface.
        RightClick(3, 6, main.MnuThSolve)
        SetSolve("0")
        Ui.Run(Sub()
                   ' Independent paraxial trace of the axial ray through the solved surface 6.
                   Dim y = CookeY1, u = CookeY1 / CookeT(0)
                   For j = 1 To 6
                       If j > 1 Then y += CookeT(j - 1) * u
                       Dim c = If(j = 6, cv(6), 1 / CookeR(j))
                       u = (CookeN(j - 1) * u - y * (CookeN(j) - CookeN(j - 1)) * c) / CookeN(j)
                   Next
                   Assert.Equal(-0.12, u, 10)
                   Assert.Equal(0.0, y + Th(6) * u, 9)
                   Assert.Equal("S", Cell(1, 6)) : Assert.Equal("S", Cell(3, 6))
                   Assert.Equal(Rd(6).ToString("0.000000"), Cell(0, 6))
                   Assert.Equal(Th(6).ToString("0.000000"), Cell(2, 6))
               End Sub)
    End Sub

    <Fact>
    Public Sub RowsAreInsertedAndDeleted()
        Ui.OpenLens("Lenses/cooke.miviro")
        ' Two surfaces before surface 3 (the stop): the surfaces behind move down, the stop with them.
        SelectRows(3, 3)
        Ui.Run(Sub() main.EditIns.PerformClick())
        Dim dlg = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.DataInsDel)().Single())
        Ui.Run(Sub() dlg.InsDelNbr.Focus())
        Type("2{ENTER}")
        Ui.Run(Sub() dlg.InsDelOKButton.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(9S, Msurf) : Assert.Equal(10, main.Lens.RowCount)
                   Assert.Equal(5S, Analysis.ASTOP)
                   For s = 3 To 4
                       Assert.Equal(0.0, Rd(s)) : Assert.Equal(0.0, Th(s)) : Assert.Equal("AIR", GLname(s))
                       Assert.Equal("AIR", Cell(4, s))
                   Next
                   Assert.Equal(-20.25, Rd(5)) : Assert.Equal("F2", GLname(5)) : Assert.Equal("-20.250000", Cell(0, 5))
                   Assert.Equal(-17.285, Rd(8)) : Assert.Equal(43.0, Th(8))
               End Sub)
        ' Deleting them again gives the lens back.
        SelectRows(3, 4)
        Ui.Run(Sub() main.EditDel.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(7S, Msurf) : Assert.Equal(8, main.Lens.RowCount)
                   Assert.Equal(3S, Analysis.ASTOP)
                   For s = 1 To 6
                       Assert.Equal(CookeR(s), Rd(s)) : Assert.Equal(CookeT(s), Th(s)) : Assert.Equal(CookeN(s), Rn(s, 1))
                   Next
                   Assert.Equal("F2", Cell(4, 3))
               End Sub)
    End Sub

    <Fact>
    Public Sub SurfacesAreCopiedCutAndPasted()
        Ui.OpenLens("Lenses/cooke.miviro")
        ' Copy the first element (surfaces 1-2) and paste it before the image surface.
        SelectRows(1, 2)
        Ui.Run(Sub() main.EditCopy.PerformClick())
        SelectRows(7, 7)
        Ui.Run(Sub() main.EditPaste.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(9S, Msurf)
                   Assert.Equal(21.25, Rd(7)) : Assert.Equal(-158.65, Rd(8)) : Assert.Equal("SK16", GLname(7))
                   Assert.Equal(1.6204, Rn(7, 1)) : Assert.Equal("21.250000", Cell(0, 7)) : Assert.Equal("SK16", Cell(4, 7))
               End Sub)
        ' Cut the last element (surfaces 5-6): the pasted copy moves up behind surface 4.
        SelectRows(5, 6)
        Ui.Run(Sub() main.EditCut.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(7S, Msurf)
                   Assert.Equal(21.25, Rd(5)) : Assert.Equal(-158.65, Rd(6)) : Assert.Equal("SK16", GLname(5))
                   Assert.Equal("-158.650000", Cell(0, 6))
               End Sub)
        ' Paste the cut element back before surface 5.
        SelectRows(5, 5)
        Ui.Run(Sub() main.EditPaste.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(9S, Msurf)
                   Assert.Equal(141.25, Rd(5)) : Assert.Equal(-17.285, Rd(6)) : Assert.Equal(21.25, Rd(7))
                   Assert.Equal("141.250000", Cell(0, 5))
               End Sub)
    End Sub

    <Fact>
    Public Sub TrialLimitOfTenSurfacesHolds()
        Ui.OpenLens("Lenses/cooke.miviro")
        Const refusal As String = "Number of surfaces will be larger than Max number (10). Request canceled."
        ' Six lens surfaces: five more would make eleven.
        SelectRows(2, 2)
        Ui.Run(Sub() main.EditIns.PerformClick())
        Dim dlg = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.DataInsDel)().Single())
        Ui.Run(Sub() dlg.InsDelNbr.Focus())
        Type("5{ENTER}")
        Ui.Run(Sub() dlg.InsDelOKButton.PerformClick())
        Assert.Contains(refusal, Ui.Messages)
        Assert.Equal(7S, Ui.Run(Function() Msurf))
        ' Four more make ten, which is allowed; pasting two more surfaces then is refused.
        Type("4{ENTER}")
        Ui.Run(Sub() dlg.InsDelOKButton.PerformClick())
        Assert.Equal(11S, Ui.Run(Function() Msurf))
        SelectRows(1, 2)
        Ui.Run(Sub() main.EditCopy.PerformClick())
        Dim before = Ui.Messages.Count
        SelectRows(1, 1)
        Ui.Run(Sub() main.EditPaste.PerformClick())
        Assert.Equal({refusal}, Ui.MessagesSince(before))
        Assert.Equal(11S, Ui.Run(Function() Msurf))
    End Sub

    <Fact>
    Public Sub SurfaceOptionsAreShownAndKeptInTheFile()
        Dim copy = Path.Combine(Path.GetTempPath(), "grid-options.miviro")
        File.Copy("Lenses/cooke.miviro", copy, True)
        Ui.OpenLens(copy)
        Dim special = 5 + 1 + 3, aperture = 5 + 1 + 2
        ' Surface 6 picks up the shape of surface 1 with sign -1.
        RightClick(1, 6, main.PikShapeNegative)
        Dim pick = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.PickUpOption)().Single())
        Ui.Run(Sub() pick.iSurfBox.Focus())
        Type("1{ENTER}")
        Ui.Run(Sub() pick.SetteiButton.PerformClick())
        ' Surface 2 becomes aspheric.
        RightClick(special, 2, main.Aspheric)
        Dim asp = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.SpecialData)().Single())
        Ui.Run(Sub() asp.NbrCC.Focus())
        Type("-1.5{ENTER}")
        Ui.Run(Sub() asp.NbrAD.Focus())
        Type("2E-5{ENTER}")
        Ui.Run(Sub() asp.OK_Button.PerformClick())
        ' Surface 4 gets a central obstruction of radius 1.5.
        RightClick(special, 4, main.Obstruct)
        Dim obs = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.EntryDialog)().Single())
        Ui.Run(Sub() obs.EntryNbr.Focus())
        Type("1.5{ENTER}")
        Ui.Run(Sub() obs.SetButton.PerformClick())
        ' The clear aperture of surface 1 is checked.
        RightClick(aperture, 1, main.SelectON)
        Dim shown = Sub()
                        Assert.Equal(-1.0, PickCoef(6, 1)) : Assert.Equal(1S, PickRefSurf(6, 1))
                        Assert.Equal(-21.25, Rd(6)) : Assert.Equal("P", Cell(1, 6)) : Assert.Equal("-21.250000", Cell(0, 6))
                        Assert.Equal(-1.5, Conic(2), 12) : Assert.Equal(0.00002, ASPV(2, 1), 15) : Assert.Equal(" AS", Cell(special, 2))
                        Assert.Equal(1.5, COBS(4)) : Assert.Equal(" OB", Cell(special, 4))
                        Assert.Equal(1S, IClap(1)) : Assert.Equal("A ON", Cell(aperture, 1))
                    End Sub
        Ui.Run(shown)
        Ui.Run(Sub() main.Menu_Wsave(4).PerformClick())
        Ui.OpenLens(copy)
        Ui.Run(shown)
    End Sub

    ''' <summary>Leaves no dialog of these jobs open for the next test.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Dialogs.Clear()
        Ui.Run(Sub()
                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot main AndAlso x.Visible).ToArray()
                       f.Close()
                   Next
               End Sub)
    End Sub

    Private Function Cell(ByVal col As Integer, ByVal row As Integer) As String
        Return CStr(main.Lens.Item(col, row).Value)
    End Function

    ''' <summary>A right click on a cell, then a click on the item of the menu that it opened.</summary>
    Private Sub RightClick(ByVal col As Integer, ByVal row As Integer, ByVal item As ToolStripMenuItem)
        Click(col, row, MouseButtons.Right)
        Ui.Run(Sub()
                   Assert.True(item.Owner.Visible, item.Text & ": its menu did not open")
                   CType(item.Owner, ToolStripDropDown).Close()
                   item.PerformClick()
               End Sub)
    End Sub

    ''' <summary>Clicks the row header of the first surface, then takes in the others to the last (as Shift+click does).</summary>
    Private Sub SelectRows(ByVal first As Integer, ByVal last As Integer)
        Click(-1, first, MouseButtons.Left)
        Ui.Run(Sub()
                   For r = first + 1 To last
                       main.Lens.Rows(r).Selected = True
                   Next
               End Sub)
    End Sub

    ''' <summary>Types the target into the open SolveOption dialog and presses its Setup button.</summary>
    Private Sub SetSolve(ByVal value As String)
        Dim dlg = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.SolveOption)().Single())
        Ui.Run(Sub() dlg.EntryNbrBox.Focus())
        Type(value & "{ENTER}")
        Ui.Run(Sub() dlg.SetteiButton.PerformClick())
    End Sub
End Class
