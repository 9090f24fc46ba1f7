Imports MIVIRO.DEFINI
Imports MIVIRO.ComAnalysis

''' <summary>
''' Glass catalogs and My catalog (Edit menu), component analysis and close-distance correction (Tools menu),
''' the zoom position search and the Help menu, run through the menus as a trial user does.
''' </summary>
Public Class CatalogAnalysisTests
    Implements IDisposable
    ' The two-group lens of Lenses/catmisc-twogroup.miviro: radii, thicknesses and indices (d line).
    Private Shared ReadOnly R As Double() = {50, -50, -40, 200}
    Private Shared ReadOnly N As Double() = {1.5168, 1, 1.62004, 1}
    ' The cemented doublet of Lenses/catmisc-doublet.miviro (N-BAF10 / N-SF6, d line), from surface 0.
    Private Shared ReadOnly DoubletR As Double() = {0, 63, -45, -180}
    Private Shared ReadOnly DoubletT As Double() = {0, 5, 2.5}
    Private Shared ReadOnly DoubletN As Double() = {1, 1.67003, 1.80518, 1}

    Private Shared ReadOnly Property Forms As Global.MIVIRO.My.MyProject.MyForms
        Get
            Return Global.MIVIRO.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Leaves no window of these jobs open for the next test, as closing them would.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub()
                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot Ui.MainForm AndAlso x.Visible).ToArray()
                       f.Close()
                   Next
               End Sub)
    End Sub

    ''' <summary>Closes the result table and the dialog, as their Close and Cancel do, so the main window is enabled again.</summary>
    Private Shared Sub CloseDialogs()
        Ui.Run(Sub()
                   Forms.Hyouji.Close()
                   Forms.Tansaku.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' Paraxial transfer matrix (y, n·u) of surfaces 1..k of the lens above with the air gaps given, and the
    ''' distance behind its last surface at which an axial object at distance s (in front of surface 1) is imaged.
    ''' </summary>
    Private Shared Function ImageDistance(ByVal first As Integer, ByVal last As Integer, ByVal gaps As Double(), ByVal s As Double) As Double
        Dim a = 1.0, b = If(Double.IsInfinity(s), 0.0, s), c = 0.0, d = 1.0    ' the transfer over s in air
        Dim n0 = 1.0
        For i = first To last
            Dim p = (N(i - 1) - n0) / R(i - 1)
            c -= p * a : d -= p * b
            If i < last Then
                Dim t = gaps(i) / N(i - 1)
                a += t * c : b += t * d
            End If
            n0 = N(i - 1)
        Next
        Return If(Double.IsInfinity(s), -a / c, -b / d)
    End Function

    Private Shared Function Efl(ByVal first As Integer, ByVal last As Integer, ByVal gaps As Double()) As Double
        Dim p1 = (N(first - 1) - 1) / R(first - 1), p2 = (1 - N(first - 1)) / R(last - 1)
        Return 1 / (p1 + p2 - gaps(first) / N(first - 1) * p1 * p2)
    End Function

    ''' <summary>
    ''' A y-nu trace through surfaces first..last of the doublet of a ray parallel to the axis at height 1, sent
    ''' forward (dir 1) or back from the image side (dir -1): where it crosses the axis (the back or front focus)
    ''' and the principal point, both from the last (or first) surface.
    ''' </summary>
    Private Shared Function Cardinal(ByVal first As Integer, ByVal last As Integer, ByVal dir As Integer) As Double()
        Dim y = 1.0, nu = 0.0, s = If(dir > 0, first, last)
        Do
            nu -= dir * y * (DoubletN(s) - DoubletN(s - 1)) / DoubletR(s)
            If s = If(dir > 0, last, first) Then Exit Do
            Dim g = If(dir > 0, s, s - 1)
            y += dir * DoubletT(g) * nu / DoubletN(g)
            s += dir
        Loop
        Dim n = DoubletN(If(dir > 0, last, first - 1))
        Return {-y * n / nu, (1 - y) * n / nu}
    End Function

    ''' <summary>Edit › Glass catalog › Schott / Ohara list every glass of the shipped catalog with the indices its own formula gives.</summary>
    <Fact>
    Public Sub GlassCatalogListsEachGlassWithTheIndicesOfItsFormula()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim lines = Ui.Run(Function() GlassClipFor("Schott", main.SchottCtlg))
        CheckCatalog("Gcl/_SCHOTTforMIVIRO", 9, lines)
        lines = Ui.Run(Function() GlassClipFor("Ohara", main.OHARActlg))
        CheckCatalog("Gcl/_OHARAforMIVIRO", 11, lines)
    End Sub

    ''' <summary>Clicks the maker's catalog item and gives back the list GlassOut draws into the Catalog window.</summary>
    Private Shared Function GlassClipFor(ByVal maker As String, ByVal item As ToolStripMenuItem) As String()
        item.PerformClick()
        Assert.True(Forms.Catalog.Visible)
        Assert.Equal(maker & " Glass Catalog - Refractive Index", Forms.Catalog.Text)
        Assert.NotNull(Forms.Catalog.DrawP.Image)
        Dim text As String = ""
        If maker = "Schott" Then GlassClip(SchottName, SchottIndex, NbrSchott, text, 1, "d")
        If maker = "Ohara" Then GlassClip(OharaName, OharaIndex, NbrOhara, text, 1, "d")
        Return text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToArray()
    End Function

    Private Shared Sub CheckCatalog(ByVal catalogFile As String, ByVal skipped As Integer, ByVal listed As String())
        ' d, F, C, g, e, F', C' lines in µm; the list shows Nd Vd Ne Ve NF NC NF' NC' Ng.
        Dim waves = {0.5875618, 0.4861327, 0.6562725, 0.4358343, 0.546074, 0.4799914, 0.6438469}
        Dim glasses = File.ReadAllLines(catalogFile).Skip(1).Where(Function(l) l <> "" AndAlso Not l.StartsWith("$")).ToArray()
        Assert.NotEmpty(glasses)
        Assert.Equal(glasses.Length, listed.Length)
        For g = 0 To glasses.Length - 1
            Dim f = glasses(g).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim k = f.Skip(8 + skipped).Take(6).Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray()
            Dim idx = waves.Select(Function(w) Sellmeier(w, k(0), k(1), k(2), k(3), k(4), k(5))).ToArray()
            Dim row = listed(g).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(CStr(g + 1), row(0))
            Assert.Equal(f(0), row(1))
            Dim shown = Function(i As Integer) Double.Parse(row(i), Globalization.CultureInfo.InvariantCulture)
            Assert.InRange(Math.Abs(shown(2) - idx(0)), 0, 0.000001)     ' Nd
            Assert.InRange(Math.Abs(shown(3) - (idx(0) - 1) / (idx(1) - idx(2))), 0, 0.02)    ' Vd
            Assert.InRange(Math.Abs(shown(4) - idx(4)), 0, 0.000001)     ' Ne
            Assert.InRange(Math.Abs(shown(6) - idx(1)), 0, 0.000001)     ' NF
            Assert.InRange(Math.Abs(shown(7) - idx(2)), 0, 0.000001)     ' NC
            Assert.InRange(Math.Abs(shown(8) - idx(5)), 0, 0.000001)     ' NF'
            Assert.InRange(Math.Abs(shown(9) - idx(6)), 0, 0.000001)     ' NC'
            Assert.InRange(Math.Abs(shown(10) - idx(3)), 0, 0.000001)    ' Ng
        Next
    End Sub

    ''' <summary>
    ''' Edit › Add to My catalog writes the lens's user glass to Sav\MyGlassCtlg and reads the file back;
    ''' Edit › Glass catalog › My catalog shows it. The items are shown where the settings ask for My catalog.
    ''' </summary>
    <Fact>
    Public Sub AddToMyCatalogWritesTheUserGlassAndMyCatalogShowsIt()
        Dim main = Ui.MainForm
        Dim catalog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sav", "MyGlassCtlg")
        File.WriteAllLines(catalog, {"VER 330(Fixed line)", "$User Private Glass"})
        Dim glass = "_C" & DateTime.Now.Ticks.ToString().Substring(8)
        Dim lens = Path.Combine(Path.GetTempPath(), "catmisc-userglass.miviro")
        File.WriteAllText(lens, File.ReadAllText("Lenses/catmisc-twogroup.miviro").Replace(" F2 ", " " & glass & " "))
        Ui.OpenLens(lens)
        Ui.Run(Sub()
                   main.MyCtlgSave.Visible = True
                   main.MyCatalog.Visible = True
               End Sub)
        Dim from = Ui.Messages.Count
        Ui.Run(Sub() main.MyCtlgSave.PerformClick())
        Assert.Equal("Added " & glass & " to MyCatalog.", Said(from))
        Dim written = File.ReadAllLines(catalog).Last().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal({glass.Substring(1), "1", "1.6200400"}, written)
        ' The file was read back: the glass stands in the list the grid's glass lookup searches.
        Ui.Run(Sub() Assert.Equal(glass.Substring(1), GLnameC(GLcount)))
        Ui.Run(Sub() Assert.Equal(1.62004, GLindx(GLcount, 1), 7))

        Ui.Run(Sub() main.MyCatalog.PerformClick())
        Ui.Run(Sub()
                   Assert.True(Forms.ELSMSG.Visible)
                   Assert.Equal("MIVIRO_MyGlassCatalog", Forms.ELSMSG.Text)
                   Assert.Contains(glass.Substring(1), FileText)
               End Sub)
        ' A second Add finds the glass registered with as many wavelengths and changes nothing.
        from = Ui.Messages.Count
        Ui.Run(Sub() main.MyCtlgSave.PerformClick())
        Assert.Equal("No data updated.", Said(from))
    End Sub

    ''' <summary>A glass added to My catalog is found by its name typed without the "_" in a glass cell, and becomes that user glass.</summary>
    <Fact>
    Public Sub AGlassAddedToMyCatalogIsFoundByItsTypedName()
        Dim main = Ui.MainForm
        File.WriteAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sav", "MyGlassCtlg"), {"VER 330(Fixed line)", "$User Private Glass"})
        Dim glass = "V" & DateTime.Now.Ticks.ToString().Substring(8)
        Dim lens = Path.Combine(Path.GetTempPath(), "catmisc-mycatalog.miviro")
        File.WriteAllText(lens, File.ReadAllText("Lenses/catmisc-twogroup.miviro").Replace(" F2 ", " _" & glass & " "))
        Ui.OpenLens(lens)
        Ui.Run(Sub() main.MyCtlgSave.PerformClick())
        Dim from = Ui.Messages.Count
        Ui.Run(Sub() main.Lens.Focus())
        Ui.TypeInto(4, 1, glass & "{ENTER}")
        Assert.Equal("", Said(from))
        Ui.Run(Sub()
                   Assert.Equal("_" & glass, GLname(1)) : Assert.Equal("_" & glass, main.Lens.Item(4, 1).Value)
                   Assert.Equal(1.62004, Rn(1, 1)) : Assert.Equal("1.620040", main.Lens.Item(6, 1).Value)
               End Sub)
    End Sub

    ''' <summary>Tools › Component › Every lens unit lists each group of a two-group lens with its own paraxial focal length.</summary>
    <Fact>
    Public Sub ComponentAnalysisGivesEachGroupItsOwnFocalLength()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/catmisc-twogroup.miviro")
        Ui.Run(Sub() main.BubunAllUnit.PerformClick())
        Dim gaps = {0.0, 4, 10, 3}
        Ui.Run(Sub()
                   Assert.True(Forms.Hyouji.Visible)
                   Assert.Equal("Component Analysis", Forms.Hyouji.Text)
                   Assert.Equal(2S, MaxDataMemory)
                   For g = 0 To 1
                       Dim first = 2 * g + 1, last = 2 * g + 2
                       Assert.Equal(first, DataMemory(g + 1, 1))
                       Assert.Equal(last, DataMemory(g + 1, 2))
                       Assert.Equal(Efl(first, last, gaps), DataMemory(g + 1, 7), 9)
                       ' back focus: behind the group's last surface, for an object at infinity
                       Assert.Equal(ImageDistance(first, last, gaps, Double.PositiveInfinity), DataMemory(g + 1, 6), 9)
                   Next
               End Sub)
    End Sub

    ''' <summary>
    ''' Tools › Component › Every lens unit on a cemented doublet: each element, with glass on one side, and the
    ''' doublet have the principal points and foci of a paraxial trace.
    ''' </summary>
    <Fact>
    Public Sub ComponentAnalysisOfTheElementsOfACementedDoublet()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/catmisc-doublet.miviro")
        Ui.Run(Sub() main.BubunAllUnit.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(3S, MaxDataMemory)
                   For Each g In {1, 2, 3}
                       Dim first = {1, 2, 1}(g - 1), last = {2, 3, 3}(g - 1)
                       Assert.Equal({first, last}, {CInt(DataMemory(g, 1)), CInt(DataMemory(g, 2))})
                       Dim front = Cardinal(first, last, -1), back = Cardinal(first, last, 1)
                       Assert.Equal(front(1), DataMemory(g, 3), 6)
                       Assert.Equal(back(1), DataMemory(g, 4), 6)
                       Assert.Equal(front(0), DataMemory(g, 5), 6)
                       Assert.Equal(back(0), DataMemory(g, 6), 6)
                   Next
               End Sub)
    End Sub

    ''' <summary>
    ''' Tools › Positioning › Front Lens Move for an object-image distance of 1000 moves the front group so that
    ''' the image stays at the infinite-conjugate image distance, and Update Th writes the thicknesses back.
    ''' </summary>
    <Fact>
    Public Sub FrontGroupFocusingBringsTheImageBackToTheImagePlane()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/catmisc-twogroup.miviro")
        Dim bfd = ImageDistance(1, 4, {0.0, 4, 10, 3}, Double.PositiveInfinity)
        Ui.Run(Sub() main.MenuMaeKuri.PerformClick())
        Dim t = Ui.Run(Function() Forms.Tansaku)
        Ui.Run(Sub()
                   Assert.Equal("Front Lens Move for finite conjugate", t.Text)
                   t.BariNbr.Text = "2"
                   t.Ztarget.Text = "1000"
                   t.ExeCute.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.True(t.UpdateTh.Visible)
                   t.UpdateTh.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.Equal(4.0, Th(1)) : Assert.Equal(3.0, Th(3))
                   Assert.InRange(Th(2), 10.5, 20)     ' the front group moved out
                   Assert.Equal(bfd, Th(4), 6)
                   Assert.Equal(bfd, ImageDistance(1, 4, {0.0, 4, Th(2), 3}, Th(0)), 6)
                   Assert.Equal(1000.0, Th(0) + 4 + Th(2) + 3 + Th(4), 6)
                   Assert.Equal(Th(2), Val(main.Lens.Item(2, 2).Value), 5)
               End Sub)
    End Sub

    ''' <summary>What a trial user is refused, and the analysis faults that stop with a message.</summary>
    <Fact>
    Public Sub TrialAndFaultPathsStopWithTheirMessages()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/catmisc-twogroup.miviro")
        Dim from As Integer
        Dim refused = Sub(item As ToolStripItem, message As String)
                          from = Ui.Messages.Count
                          Ui.Run(Sub() item.PerformClick())
                          Assert.Equal(message, Said(from))
                          Assert.False(Ui.Run(Function() Forms.Tansaku.Visible))
                      End Sub
        ' Zoom position search: the menu is hidden for the trial licence, and its items refuse.
        Assert.False(Ui.Run(Function() main._Menu_Zoom_0.Visible))
        refused(main.G2MugenTansaku, "Not available for unregistered user.")
        refused(main.G3Tansaku, "Not available for the unregistered user.")
        refused(main.G4TansakuF, "Not available for unregistered user.")
        refused(main.G4TansakuA, "Not available for unregistered user.")
        refused(main.MenuZenKuri, "Not available for Unregistered user.")
        refused(main._InnerFocus_3, "Not available for Unregistered user.")
        ' The result table is not saved to Sav\LensComponentData.txt for a trial user.
        Ui.Run(Sub() main.BubunAllUnit.PerformClick())
        from = Ui.Messages.Count
        Ui.Run(Sub() Forms.Hyouji.SaveLensPosition.PerformClick())
        Assert.Equal("Not available for Unregistered uer.", Said(from))
        CloseDialogs()
        ' Component analysis from surface 2 (after the first glass) to 1 is refused.
        Ui.Run(Sub() main.BubunObj.PerformClick())
        from = Ui.Messages.Count
        Ui.Run(Sub()
                   Forms.Tansaku.BariNbr.Text = "2"
                   Forms.Tansaku.CompeNbr.Text = "1"
                   Forms.Tansaku.ExeCute.PerformClick()
               End Sub)
        Assert.Equal("Last Surf Nbr is invalid.", Said(from))
    End Sub

    ''' <summary>Help › Help and the dialogs' Help[F1] ask for help; Licence, User info and Version say their texts.</summary>
    <Fact>
    Public Sub HelpAndInformationMenus()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/catmisc-twogroup.miviro")
        ' Help goes to the active window: the windows other tests left open are closed first.
        Ui.Run(Sub()
                   Forms.ELSMSG.Close()
                   Forms.Catalog.Close()
               End Sub)
        Dim asked As New List(Of Object)
        Dim listen As HelpEventHandler = Sub(s, e) asked.Add(s)
        Try
            Ui.Run(Sub() AddHandler main.HelpRequested, listen)
            Ui.Run(Sub() main.CFVhelp.PerformClick())
            Assert.NotEmpty(asked)
            Ui.Run(Sub() main.BubunObj.PerformClick())
            Ui.Run(Sub()
                       AddHandler Forms.Tansaku.HelpRequested, listen
                       Forms.Tansaku.HelpButton.Focus()
                       asked.Clear()
                       Forms.Tansaku.HelpButton.PerformClick()
                   End Sub)
            Assert.Contains(Ui.Run(Function() Forms.Tansaku), asked)
            CloseDialogs()
        Finally
            Ui.Run(Sub() RemoveHandler main.HelpRequested, listen)
        End Try

        Ui.Run(Sub() main._LicenseInfo_1.PerformClick())
        Ui.Run(Sub()
                   Assert.True(Forms.ELSMSG.Visible)
                   Assert.Equal("MIVIRO End-User License", Forms.ELSMSG.Text)
                   Assert.Contains("MIVIRO Lab will not be liable for any damages", FileText)
               End Sub)

        Dim from = Ui.Messages.Count
        Ui.Run(Sub() main.UserInfo.PerformClick())
        Dim id = Said(from).Split({vbCrLf}, StringSplitOptions.None).Single(Function(l) l.StartsWith("  Host ID  = ")).Substring(13)
        Assert.Matches("^[0-9]+$", id)
        Assert.Equal("Host ID : " & id, Ui.Run(Function() Clipboard.GetText()))

        from = Ui.Messages.Count
        Ui.Run(Sub() main._Version_2.PerformClick())
        Assert.Contains(CStr(Ui.Run(Function() VerNbr)), Said(from))
    End Sub
End Class
