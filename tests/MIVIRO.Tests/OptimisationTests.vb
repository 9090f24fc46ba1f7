Imports MIVIRO.DEFINI
Imports MIVIRO.OptimizeCom

''' <summary>
''' Optimize menu as a trial user: variables and merit function set up, checked, listed and kept in
''' the lens file; a DLS run; the trial limits. The singlet is SK16 (n = 1.6204), radii 60 and -60,
''' 4 thick; optim-singlet-efl.miviro holds the same lens with both curvatures free and an EFL target
''' of 100, as the program saved it.
''' </summary>
Public Class OptimisationTests
    Implements IDisposable

    Private Const N As Double = 1.6204, T As Double = 4.0

    ''' <summary>EFL of a thick lens in air from its two curvatures.</summary>
    Private Shared Function ThickLensEfl(ByVal c1 As Double, ByVal c2 As Double) As Double
        Return 1 / ((N - 1) * (c1 - c2) + (N - 1) ^ 2 * T * c1 * c2 / N)
    End Function

    ''' <summary>Opens a copy of a test lens through File › Open, declining to save the lens that is open.</summary>
    Private Shared Function OpenLens(ByVal name As String) As String
        Dim work As String = Path.Combine(Path.GetTempPath(), "optim-tests", name)
        Directory.CreateDirectory(Path.GetDirectoryName(work))
        File.Copy(Path.GetFullPath("Lenses/" & name), work, True)
        Ui.OpenLens(work)
        Return work
    End Function

    ''' <summary>Leaves the program as its start does: no optimisation window and no lens open.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub() Application.OpenForms.OfType(Of Global.MIVIRO.OptimHyouji)().ToList().ForEach(Sub(f) f.Close()))
        If Ui.Run(Function() EditOpen) = 0 Then Return
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.Run(Sub() Ui.MainForm.EditClose.PerformClick())
    End Sub

    Private Shared Function Dialog(Of F As Form)() As F
        Return Ui.Run(Function() Application.OpenForms.OfType(Of F)().Single())
    End Function

    ''' <summary>Optimize › Variables and Merit function: entries are checked, listed with the merit value, saved and read back.</summary>
    <Fact>
    Public Sub SetupIsCheckedAndKeptInTheLensFile()
        Dim main = Ui.MainForm
        Dim work = OpenLens("optim-singlet.miviro")
        Dim said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuVariables.PerformClick())
        Dim v = Dialog(Of Global.MIVIRO.Variables)()
        Ui.Run(Sub()
                   For Each surface In {"0", "1", "2", "2"}
                       v.SurfNbrBox.Text = surface : v.VarTypComboBox.SelectedIndex = 0 : v.AddButton.PerformClick()
                   Next
                   v.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"CV for Object surface or Image surface cannot be set as variable.",
                      "Variable with the same surface number and the same type already exist." & vbCrLf & "It is not added."}, MessagesSince(said))
        Assert.Equal(2S, Ui.Run(Function() Nvariab))

        said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuOperands.PerformClick())
        Dim o = Dialog(Of Global.MIVIRO.Operands)()
        Ui.Run(Sub()
                   o.OpeTypComboBox.SelectedIndex = 0
                   o.OpeTargetBox.Text = "100"
                   o.AddButton.PerformClick()
                   o.AddButton.PerformClick()
               End Sub)
        Assert.Equal({"SYSEFL with the same target mode already exists. " & vbCrLf & "Not added. "}, MessagesSince(said))
        Dim efl0 = ThickLensEfl(1 / 60.0, -1 / 60.0)
        Assert.Equal(efl0, Ui.Run(Function() OpeElmt(1)), 6)
        ' The list's merit value: the root mean square of the one weighted term.
        Assert.Equal(100 - efl0, Ui.Run(Function() OpeStartFmt), 6)
        Ui.Run(Sub() o.CloseButton.PerformClick())

        Ui.Run(Sub() main.Menu_Wsave(4).PerformClick())
        Dim saved = File.ReadAllLines(work).Select(Function(l) String.Join(" ", l.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Contains("NVARIAB 2", saved)
        Assert.Contains(saved, Function(l) l.StartsWith("VARIAB CV 1 0 0 0.0166666"))
        Assert.Contains(saved, Function(l) l.StartsWith("VARIAB CV 2 0 0 -0.0166666"))
        Assert.Contains("NOPTELM 1", saved)
        Assert.Contains(saved, Function(l) l.StartsWith("OPTELM SYSEFL ") AndAlso l.EndsWith(" TGT") AndAlso l.Split(" "c)(9) = "100")

        OpenLens("cooke.miviro")
        Assert.Equal(0S, Ui.Run(Function() Nvariab))
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.ChooseFile(work)
        Ui.Run(Sub() main.Menu_Open_Lens(32).PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(2S, Nvariab)
                   Assert.Equal({"CV", "CV"}, {VariabType(1), VariabType(2)})
                   Assert.Equal({1S, 2S}, {jVariab(1), jVariab(2)})
                   Assert.Equal(1S, Noperand)
                   Assert.Equal("SYSEFL ", OpeType(1))
                   Assert.Equal(100.0, OpeTarget(1))
                   Assert.Equal("TGT", OpeTgtMode(1))
               End Sub)
    End Sub

    ''' <summary>Changing the element type lays out that type's fields, filled from the element named in the number box.</summary>
    <Fact>
    Public Sub OperandTypeChangeLaysOutThatTypesFields()
        Dim main = Ui.MainForm
        OpenLens("optim-singlet.miviro")
        Ui.Run(Sub() main.MenuOperands.PerformClick())
        Dim o = Dialog(Of Global.MIVIRO.Operands)()
        Ui.Run(Sub()
                   o.OpeTypComboBox.SelectedIndex = 14 ' SPDRAD
                   Assert.Equal({True, False, True, True}, {o.OpeObjBox.Visible, o.OpeRefYBox.Visible, o.jsOpeBox.Visible, o.jeOpeBox.Visible})
                   Assert.Equal({"Wvl Nbr(WV)", "Ap Divide j"}, {o.jsLabel.Text, o.jeLabel.Text})

                   o.OpeTypComboBox.SelectedIndex = 4 ' SYSLEN i to j
                   o.jsOpeBox.Text = "1" : o.jeOpeBox.Text = "2"
                   o.AddButton.PerformClick()
                   o.OpeTypComboBox.SelectedIndex = 0 ' SYSEFL
                   Assert.Equal({False, False, False}, {o.OpeObjBox.Visible, o.jsOpeBox.Visible, o.jeOpeBox.Visible})

                   o.OpeNbrBox.Text = "1"
                   o.OpeTypComboBox.SelectedIndex = 4
                   Assert.Equal({False, True, True}, {o.OpeObjBox.Visible, o.jsOpeBox.Visible, o.jeOpeBox.Visible})
                   Assert.Equal({"First Srf i", "Last Srf  j"}, {o.jsLabel.Text, o.jeLabel.Text})
                   Assert.Equal({1.0, 2.0}, {Val(o.jsOpeBox.Text), Val(o.jeOpeBox.Text)})
                   o.CloseButton.PerformClick()
               End Sub)
        ' SYSLEN 1 to 2 is the lens thickness.
        Assert.Equal(T, Ui.Run(Function() OpeElmt(1)), 9)
    End Sub

    ''' <summary>With ray aiming, a Y fan from -0.5 to 0.5 of three rays traces the rays at 0.5, 0 and -0.5 of the pupil.</summary>
    <Fact>
    Public Sub AimedYFanTracesItsOwnPupilLimits()
        OpenLens("optim-singlet-efl.miviro")
        Ui.Run(Sub() Ui.MainForm.MenuOperands.PerformClick())
        Dim o = Dialog(Of Global.MIVIRO.Operands)()
        Ui.Run(Sub()
                   o.OpeTypComboBox.SelectedIndex = 26 ' RAY_DY
                   o.OpeObjBox.Text = "0" : o.OpeRefYBox.Text = "0.5" : o.OpeRefXBox.Text = "0"
                   o.AddButton.PerformClick()
                   o.OpeTypComboBox.SelectedIndex = 30 ' YFANDY
                   o.OpeObjBox.Text = "0" : o.OpeRefYBox.Text = "-0.5" : o.OpeRefXBox.Text = "0.5"
                   o.jsOpeBox.Text = "1" : o.jeOpeBox.Text = "3"
                   o.AddButton.PerformClick()
                   o.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"RAY_DY ", "YFANDY "}, Ui.Run(Function() {OpeType(2), OpeType(3)}))
        ' On axis the rays at 0.5 and -0.5 miss the chief ray by the same amount, and the ray at 0 meets it.
        Dim dy = Ui.Run(Function() OpeElmt(2))
        Assert.True(Math.Abs(dy) > 0.1)
        Assert.Equal(Math.Abs(dy) * Math.Sqrt(2 / 3.0), Ui.Run(Function() OpeElmt(3)), 6)
    End Sub

    ''' <summary>Optimize › DLS brings the singlet to its EFL target, shows its progress and leaves the lens in the grid.</summary>
    <Fact>
    Public Sub DlsBringsTheSingletToItsEflTarget()
        Dim main = Ui.MainForm
        OpenLens("optim-singlet-efl.miviro")
        File.Delete("_BeforeOpt.bak")
        Ui.Run(Sub() main.MenuDlsOptim.PerformClick())
        Dim l = Dialog(Of Global.MIVIRO.LevenMarqOptim)()
        Dim progress As New List(Of String)
        Ui.Run(Sub()
                   ' The boxes show the stored settings: 30 iterations, initial damping 1E-08.
                   Assert.Equal({30.0, 0.00000001}, {Val(l.DlsIterMax.Text), Val(l.DampIniBox.Text)})
                   AddHandler l.Label_msg.TextChanged, Sub() progress.Add(l.Label_msg.Text)
                   l.LMexeButton.PerformClick()
               End Sub)
        Dim c1 = Ui.Run(Function() cv(1)), c2 = Ui.Run(Function() cv(2))
        Assert.Equal(100.0, ThickLensEfl(c1, c2), 4)
        Assert.Equal(100 - ThickLensEfl(1 / 60.0, -1 / 60.0), Ui.Run(Function() OpeStartFmt), 6)
        Assert.True(Ui.Run(Function() OpeEndFmt) < 0.0001)
        Assert.Contains(progress, Function(m) m.StartsWith("Exec  ... (DLS# 1 ") AndAlso m.Contains("FMT=5.102E01"))
        Assert.StartsWith("Exec Finished. Iterations:", Ui.Run(Function() l.Label_msg.Text))
        Assert.Equal(1 / c1, Val(Ui.Run(Function() main.Lens.Item(0, 1).Value)), 5)
        Assert.Equal(1 / c2, Val(Ui.Run(Function() main.Lens.Item(0, 2).Value)), 5)
        ' The lens as it was before the run is kept beside the program.
        Assert.Contains(File.ReadAllLines("_BeforeOpt.bak"), Function(x) x.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(3).SequenceEqual({"RTG", "1", "60"}))
        Ui.Run(Sub() l.CloseButton.PerformClick())
        Assert.True(Ui.Run(Function() main.Enabled))
    End Sub

    ''' <summary>An upper bound that the lens already meets does not pull DLS away from the EFL target.</summary>
    <Fact>
    Public Sub DlsIgnoresAnUpperBoundAlreadyMet()
        Dim main = Ui.MainForm
        OpenLens("optim-singlet-efl.miviro")
        Ui.Run(Sub() main.MenuOperands.PerformClick())
        Dim o = Dialog(Of Global.MIVIRO.Operands)()
        Ui.Run(Sub()
                   o.OpeTypComboBox.SelectedIndex = 0 ' SYSEFL
                   o.OpeTgtModeComboBox.SelectedIndex = 1 ' HIB
                   o.OpeTargetBox.Text = "120"
                   o.AddButton.PerformClick()
                   o.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"TGT", "HIB"}, Ui.Run(Function() {OpeTgtMode(1), OpeTgtMode(2)}))
        Ui.Run(Sub() main.MenuDlsOptim.PerformClick())
        Dim l = Dialog(Of Global.MIVIRO.LevenMarqOptim)()
        Ui.Run(Sub() l.LMexeButton.PerformClick())
        Assert.Equal(100.0, ThickLensEfl(Ui.Run(Function() cv(1)), Ui.Run(Function() cv(2))), 4)
        Ui.Run(Sub() l.CloseButton.PerformClick())
    End Sub

    ''' <summary>Stopping a DLS run closes the dialog and gives the main window back.</summary>
    <Fact>
    Public Sub DlsStoppedGivesTheMainWindowBack()
        Dim main = Ui.MainForm
        OpenLens("optim-singlet-efl.miviro")
        Ui.Run(Sub() main.MenuDlsOptim.PerformClick())
        Dim l = Dialog(Of Global.MIVIRO.LevenMarqOptim)()
        Ui.Run(Sub()
                   AddHandler l.Label_msg.TextChanged, Sub() If l.Label_msg.Text.StartsWith("Exec  ... (DLS# 2 ") Then l.EscButton.PerformClick()
                   l.LMexeButton.PerformClick()
               End Sub)
        Assert.True(Ui.Run(Function() l.IsDisposed))
        Assert.True(Ui.Run(Function() main.Enabled))
    End Sub

    ''' <summary>A refused DLS entry gives the dialog back, so the corrected value can be run.</summary>
    <Fact>
    Public Sub DlsEntryRefusedGivesTheDialogBack()
        OpenLens("optim-singlet-efl.miviro")
        Ui.Run(Sub() Ui.MainForm.MenuDlsOptim.PerformClick())
        Dim l = Dialog(Of Global.MIVIRO.LevenMarqOptim)()
        Dim said = Ui.Messages.Count
        Ui.Run(Sub()
                   l.DlsIterMax.Text = "0"
                   l.LMexeButton.PerformClick()
               End Sub)
        Assert.Equal({"Number of iterations must be larger than 0."}, MessagesSince(said))
        Assert.Equal({True, True, True, True}, Ui.Run(Function() {l.Enabled, l.DlsIterMax.Enabled, l.MainMenu1.Enabled, l.ControlBox}))
        Ui.Run(Sub()
                   l.DlsIterMax.Text = "30"
                   l.LMexeButton.PerformClick()
               End Sub)
        Assert.StartsWith("Exec Finished. Iterations:", Ui.Run(Function() l.Label_msg.Text))
        Ui.Run(Sub() l.CloseButton.PerformClick())
    End Sub

    ''' <summary>The variables template on a lens with an aspheric surface also takes its conic and four coefficients; the lens is then saved with all of them.</summary>
    <Fact>
    Public Sub TemplateOnAnAsphericLensIsSaved()
        Dim main = Ui.MainForm
        Dim work = OpenLens("optim-singlet.miviro")
        ' Surface 1 becomes aspheric, as the grid's Special column menu makes it.
        Ui.Click(5 + Ui.Run(Function() Nwave) + 3, 1, MouseButtons.Left)
        Ui.Run(Sub() main.Aspheric.PerformClick())
        Dim asp = Dialog(Of Global.MIVIRO.SpecialData)()
        Ui.Run(Sub() asp.NbrCC.Focus())
        Ui.Type("-1{ENTER}")
        Ui.Run(Sub() asp.OK_Button.PerformClick())
        Ui.Run(Sub() main.MenuVariables.PerformClick())
        Ui.Run(Sub()
                   Dim v = Application.OpenForms.OfType(Of Global.MIVIRO.Variables)().Single()
                   v.MnuTemplate.PerformClick()
                   v.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"CV", "CV", "TH", "TH", "CC", "AD", "AE", "AF", "AG"}, Ui.Run(Function() VariabType.Skip(1).Take(Nvariab).ToArray()))
        Dim said = Ui.Messages.Count
        Ui.Run(Sub() main.Menu_Wsave(4).PerformClick())
        Assert.Empty(MessagesSince(said))
        Dim saved = File.ReadAllLines(work).Select(Function(l) String.Join(" ", l.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Contains("NVARIAB 9", saved)
        Assert.Equal(9, saved.Count(Function(l) l.StartsWith("VARIAB ")))
    End Sub

    ''' <summary>Optimize › Setup Vignetting refuses one off-axis height in two rows; the rows left on axis are ignored; a refused Setup then Cancel keeps the rows stored.</summary>
    <Fact>
    Public Sub VignettingRefusesAnOffAxisHeightGivenTwice()
        OpenLens("optim-singlet.miviro")
        Ui.Run(Sub() Ui.MainForm.MenuVigSet.PerformClick())
        Dim s = Dialog(Of Global.MIVIRO.VigSet)()
        Dim said = Ui.Messages.Count
        Ui.Run(Sub()
                   s.ObjY1.Text = "0.5" : s.ObjY2.Text = "0.5"
                   s.SetteiButton.PerformClick()
               End Sub)
        Assert.Equal({"The same object points are specified."}, MessagesSince(said))
        Assert.False(Ui.Run(Function() s.IsDisposed))
        Ui.Run(Sub()
                   s.ObjY2.Text = "1" : s.VigYL2.Text = "-0.8"
                   s.SetteiButton.PerformClick()
               End Sub)
        Assert.Equal({"The same object points are specified."}, MessagesSince(said))
        Assert.True(Ui.Run(Function() s.IsDisposed))
        Assert.Equal({0.5, 1.0, 0.0, 0.0, 0.0}, Ui.Run(Function() Global.MIVIRO.ComAnalysis.VigObjV.Skip(1).ToArray()))
        Assert.Equal(-0.8, Ui.Run(Function() Global.MIVIRO.ComAnalysis.F1VigYL))
        ' A Setup refused for a Y-Min out of range, then Cancel, keeps the rows stored before.
        Ui.Run(Sub() Ui.MainForm.MenuVigSet.PerformClick())
        s = Dialog(Of Global.MIVIRO.VigSet)()
        Ui.Run(Sub()
                   s.ObjY3.Text = "0.7" : s.VigYL2.Text = "0.5"
                   s.SetteiButton.PerformClick()
                   s.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"The same object points are specified.", "Y-Min should be >= -1.0 and < 0.0 ."}, MessagesSince(said))
        Assert.Equal({0.5, 1.0, 0.0, 0.0, 0.0}, Ui.Run(Function() Global.MIVIRO.ComAnalysis.VigObjV.Skip(1).ToArray()))
        Assert.Equal(-0.8, Ui.Run(Function() Global.MIVIRO.ComAnalysis.VigYLV(2)))
    End Sub

    ''' <summary>What a trial user and an empty setup are refused: ten variables and ten elements at most, no Simplex nor Global Explorer, no DLS run without elements.</summary>
    <Fact>
    Public Sub TrialLimitsAndAnEmptySetupAreRefused()
        Dim main = Ui.MainForm
        OpenLens("optim-singlet.miviro")
        Dim said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuDlsOptim.PerformClick())
        Ui.Run(Sub() Dialog(Of Global.MIVIRO.LevenMarqOptim)().LMexeButton.PerformClick())
        Assert.Equal({"No element defined, or Only DSP mode elemnt defined."}, MessagesSince(said))
        Ui.Settle()
        Assert.Empty(Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.LevenMarqOptim)().ToArray()))
        Assert.True(Ui.Run(Function() main.Enabled))

        OpenLens("cooke.miviro")
        said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuVariables.PerformClick())
        Ui.Run(Sub()
                   Dim v = Application.OpenForms.OfType(Of Global.MIVIRO.Variables)().Single()
                   v.MnuTemplate.PerformClick()
                   v.CloseButton.PerformClick()
               End Sub)
        Assert.Equal({"Number of variables exceeds the limit."}, MessagesSince(said))
        ' The template takes the six curvatures, then thicknesses up to the limit.
        Assert.Equal(10S, Ui.Run(Function() Nvariab))
        Assert.Equal({"CV", "TH"}, Ui.Run(Function() {VariabType(6), VariabType(7)}))

        said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuOperands.PerformClick())
        Ui.Run(Sub()
                   Dim o = Application.OpenForms.OfType(Of Global.MIVIRO.Operands)().Single()
                   o.MnuTemplate.PerformClick()
                   o.OpeTypComboBox.SelectedIndex = 0
                   o.AddButton.PerformClick()
                   o.CloseButton.PerformClick()
               End Sub)
        Assert.Equal(10S, Ui.Run(Function() Noperand))
        Assert.Equal({"Exceeds the limit of elements. Not added."}, MessagesSince(said))

        said = Ui.Messages.Count
        Ui.Run(Sub() main.MenuNMsimplexOptim.PerformClick())
        Ui.Run(Sub() main.MenuGE_DLS.PerformClick())
        Assert.Equal({"Not available for Unregistered user.", "Not available for Unregistered user."}, MessagesSince(said))
        Assert.Empty(Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.NelderMeadOptim)().ToArray()))
    End Sub

    ''' <summary>With ray aiming, a spot size operand marks as lost the pupil points whose ray the stop aiming cannot find, as its count of good rays does.</summary>
    <Fact>
    Public Sub AimedSpotSizeMarksTheRaysItLoses()
        ' The triplet of Lenses/raystop-triplet10.miviro with a first radius of 8: at full field some
        ' rays aimed at the stop miss the lens.
        Dim work = Path.Combine(Path.GetTempPath(), "optim-tests", "optim-aimed-r8.miviro")
        Directory.CreateDirectory(Path.GetDirectoryName(work))
        File.WriteAllText(work, File.ReadAllText("Lenses/raystop-triplet10.miviro").Replace("RTG  1   22 ", "RTG  1   8 "))
        Ui.OpenLens(work)
        Ui.Run(Sub() Ui.MainForm.MenuOperands.PerformClick())
        Dim o = Dialog(Of Global.MIVIRO.Operands)()
        Ui.Run(Sub()
                   o.OpeTypComboBox.SelectedIndex = 14 ' SPDRAD
                   o.OpeObjBox.Text = "1" : o.jsOpeBox.Text = "0" : o.jeOpeBox.Text = "10"
                   o.AddButton.PerformClick()
                   o.CloseButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Dim points = CInt(Global.MIVIRO.ComAnalysis.NSPDsave(1)), good = CInt(Global.MIVIRO.ComAnalysis.NSPDtran(1))
                   Assert.InRange(good, 1, points - 1)
                   Assert.Equal(good, Global.MIVIRO.ComAnalysis.IPupilMemory.Skip(1).Take(points).Count(Function(e) e = 0))
               End Sub)
    End Sub
End Class
