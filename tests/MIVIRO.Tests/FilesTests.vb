Imports MIVIRO.DEFINI
Imports MIVIRO.ComAnalysis

''' <summary>File menu: new lens, open, recent files, save, and the refusals a trial user meets.</summary>
Public Class FilesTests
    ''' <summary>Closes the lens editor without saving, so that the next test in the run finds no lens open.</summary>
    Private Shared Sub CloseEditor()
        ' EditOpen is read on the UI thread. When it is zero, the method returns before anything
        ' is queued, so no unused answer is left for a later dialog.
        If Ui.Run(Function() EditOpen) = 0 Then Return
        ' The No is queued before the click because the save prompt appears during the click and
        ' takes the next queued answer. Without it, that prompt would have no answer.
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.Run(Sub() Ui.MainForm.EditClose.PerformClick())
    End Sub

    <Fact>
    Public Sub OpenReadsTheLensAndTheRecentListOpensItAgain()
        ' The test opens the singlet, then opens the Cooke lens so the singlet enters the recent
        ' list, then reopens it from that list.
        Dim main = Ui.MainForm
        ' The full path is needed because both the window title and the recent item's Tag are
        ' compared against it exactly.
        Dim singlet = Path.GetFullPath("Lenses/files-singlet.miviro")
        Ui.OpenLens(singlet)
        Ui.Run(Sub()
                   Assert.Equal(3S, Msurf)
                   Assert.Equal(3S, Nwave)
                   Assert.Equal("N-BK7", main.Lens.Item(4, 1).Value)
                   Assert.Equal(1S, SysApertureSpec) : Assert.Equal(10.0, SAY1)
                   Assert.Equal(1S, SysFieldSpec) : Assert.Equal(5.0, FANG)
                   Assert.Equal(1S, ASTOP)
                   Assert.Equal({0.58756, 0.48613, 0.65627}, {WaveLen(1), WaveLen(2), WaveLen(3)})
                   For w = 1 To 3
                       ' The index after surface 1 must equal NBK7 at each of the three
                       ' wavelengths, to 12 decimals.
                       Assert.Equal(NBK7(WaveLen(w)), Rn(1, w), 12)
                   Next
                   ' Plano-convex: the focal length is R1 / (n - 1), shown with four decimals.
                   Assert.StartsWith("E.F.L:" & (51.68 / (NBK7(0.58756) - 1)).ToString("0.0000") & "  Ent Beam Rad:10.0000  Field(deg):5.0000", main.ParaxLabel.Text)
                   Assert.EndsWith("[" & singlet & "]", main.Text)
               End Sub)

        ' Opening the Cooke lens replaces the singlet. The check that Msurf is 7 confirms the swap
        ' happened.
        Ui.OpenLens("Lenses/cooke.miviro")
        Assert.Equal(7S, Ui.Run(Function() Msurf))
        ' Said(from) sees only the messages shown after this count, so earlier prompts do not
        ' affect the assertion.
        Dim from = Ui.Messages.Count
        Ui.Answers.Enqueue(DialogResult.No)
        ' Recent items are matched by Tag. If the singlet is missing from the list, First throws
        ' and the test fails.
        Ui.Run(Sub() main._Menu_File_0.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(m) CStr(m.Tag) = singlet).PerformClick())
        ' This reopen prompt and the close prompt asserted below differ in wording, and each is
        ' checked exactly.
        Assert.Equal("Save the current lens?", Said(from))
        Ui.Run(Sub()
                   Assert.Equal(3S, Msurf)
                   Assert.Equal(singlet, LensDataFile)
                   Assert.Equal("N-BK7", main.Lens.Item(4, 1).Value)
                   Assert.Equal(10.0, SAY1)
               End Sub)
        from = Ui.Messages.Count
        CloseEditor()
        ' The prompt is raised inside CloseEditor and answered by the No that CloseEditor queued.
        Assert.Equal("Save current lens?", Said(from))
        Ui.Run(Sub()
                   Assert.Equal(0S, EditOpen)
                   Assert.False(main.Lens.Visible)
                   Assert.Equal(CopyRight, main.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditedLensThatReadsBackEqual()
        Dim main = Ui.MainForm
        Dim file = Path.Combine(Path.GetTempPath(), "files-save.miviro")
        ' Overwriting a temp copy keeps the fixture unchanged, so reruns start from the same lens.
        IO.File.Copy("Lenses/files-triplet.miviro", file, True)
        Ui.OpenLens(file)
        ' The snapshot takes the first nine entries of each surface array and the indices at three
        ' wavelengths. Because it is a lambda, it can be evaluated again after reopening.
        Dim lens = Function() New Object() {Msurf, Nwave, ASTOP, SAY1, FANG, RayAiming, Rd.Take(9).ToArray(), Th.Take(9).ToArray(), GLname.Take(9).ToArray(), Clap.Take(9).ToArray(),
                                            Enumerable.Range(0, 9).SelectMany(Function(j) {Rn(j, 1), Rn(j, 2), Rn(j, 3)}).ToArray()}
        ' The title edit and the snapshot happen in one UI call, so before is exactly the state
        ' that Save writes.
        Dim before = Ui.Run(Function()
                                main.AspDataName.Text = "Triplet, edited"
                                Return lens()
                            End Function)
        Ui.Run(Sub() main.Menu_Wsave(4).PerformClick())
        Dim lines = IO.File.ReadAllLines(file)
        Assert.Equal("Triplet, edited", lines(0))
        ' The second line's fields are compared after splitting on spaces, so the column widths do
        ' not matter.
        Assert.Equal({"332", "8", "3"}, lines(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
        Assert.StartsWith("RTG  3  -20.25   1  F2", lines(11))

        ' Opening another lens in between forces the next open to read the saved file from disk.
        Ui.OpenLens("Lenses/cooke.miviro")
        Ui.OpenLens(file)
        ' Object arrays are compared element by element, nested arrays included.
        Assert.Equal(before, Ui.Run(lens))
        Assert.Equal("Triplet, edited", Ui.Run(Function() main.AspDataName.Text))
        CloseEditor()
    End Sub

    ''' <summary>Save writes the lens again when its file was removed after it was opened.</summary>
    <Fact>
    Public Sub SaveWritesTheLensWhenItsFileIsGone()
        Dim main = Ui.MainForm
        Dim file = Path.Combine(Path.GetTempPath(), "files-gone.miviro")
        IO.File.Copy("Lenses/files-triplet.miviro", file, True)
        Ui.OpenLens(file)
        ' The file is deleted after it has been read, so Save has to create it again.
        IO.File.Delete(file)
        Dim from = Ui.Messages.Count
        Ui.Run(Sub() main.Menu_Wsave(4).PerformClick())
        ' An empty Said result means Save showed no message.
        Assert.Equal("", Said(from))
        Assert.True(IO.File.Exists(file))
        Assert.StartsWith("RTG  3  -20.25   1  F2", IO.File.ReadAllLines(file)(11))
        CloseEditor()
    End Sub

    <Fact>
    Public Sub NewLensMakesAnEmptyLensWithinTheTrialLimit()
        Dim main = Ui.MainForm
        Ui.OpenLens("Lenses/cooke.miviro")
        ' The surface limit as the start leaves it, before any file has been read.
        Ui.Run(Sub() LensUpLimNbr = 99)
        Dim from = Ui.Messages.Count
        Ui.Answers.Enqueue(DialogResult.No)
        Ui.Run(Sub() main.Menu_New_Lens(12).PerformClick())
        Assert.StartsWith("Lens Data Is Open.", Said(from))
        ' Single fails unless exactly one NewLensData dialog is open.
        Dim dialog = Ui.Run(Function() Application.OpenForms.OfType(Of Global.MIVIRO.NewLensData)().Single())
        Ui.Run(Sub()
                   dialog.DataName.Text = "Ten surfaces"
                   dialog.NbrData.Text = "  11"
                   dialog.NbrWave.Text = "   2"
                   dialog.OK_button.PerformClick()
               End Sub)
        Assert.Equal("Number of surfaces cannot exceed 10.", Said(from + 1))
        ' The refusal leaves the Cooke lens in place and the dialog open, so the same dialog is
        ' reused below.
        Assert.Equal(7S, Ui.Run(Function() Msurf))
        Ui.Run(Sub()
                   dialog.NbrData.Text = "  10"
                   dialog.OK_button.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   ' Ten entered surfaces give an Msurf of 11 and 12 grid rows (rows 0 to 11),
                   ' each of them AIR.
                   Assert.Equal(11S, Msurf)
                   Assert.Equal(2S, Nwave)
                   Assert.Equal(12, main.Lens.RowCount)
                   Assert.Equal(1.0E+15, Th(0))
                   Assert.All(Enumerable.Range(0, 12), Sub(j) Assert.Equal("AIR", main.Lens.Item(4, j).Value))
                   Assert.Equal("Ten surfaces", main.AspDataName.Text)
                   Assert.Equal(1S, EditOpen)
               End Sub)
        CloseEditor()
    End Sub

    ''' <summary>A lens of more surfaces than a trial user may open is refused, and the program goes on.</summary>
    <Fact>
    Public Sub OpenRefusesALensOverTheSurfaceLimitAndTheProgramGoesOn()
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim from = Ui.Messages.Count
        Ui.OpenLens("Lenses/files-eleven.miviro")
        ' Said joins the messages shown since from with "|". Here they are the save prompt, then
        ' the refusal.
        Assert.Equal("save the current lens to file?|Nbr of surfaces should be >= 1." & vbCrLf & "and <= 10.", Said(from))
        Ui.Run(Sub()
                   Assert.Equal(0S, EditOpen)
                   ' A refused open leaves no lens in the editor and no file name.
                   Assert.Equal("", LensDataFile)
               End Sub)
        ' Opening the Cooke lens again shows the program still works after the refusal.
        Ui.OpenLens("Lenses/cooke.miviro")
        Assert.Equal(7S, Ui.Run(Function() Msurf))
        CloseEditor()
    End Sub

    ''' <summary>A file without a title line, and Save As for a trial user, are refused with the program's messages.</summary>
    <Fact>
    Public Sub RefusalsOfTheFileMenu()
        Dim main = Ui.MainForm
        Dim notitle = Path.GetFullPath("Lenses/files-notitle.miviro")
        Ui.OpenLens("Lenses/cooke.miviro")
        Dim from = Ui.Messages.Count
        Ui.OpenLens(notitle)
        Assert.Equal("save the current lens to file?|Identifier for lens not defined.", Said(from))
        Ui.Run(Sub()
                   Assert.False(main.Lens.Visible)
                   Assert.Equal(0S, EditOpen)
                   Assert.Equal("", LensDataFile)
                   ' A file that failed to open is not added to the recent list.
                   Assert.DoesNotContain(main._Menu_File_0.DropDownItems.Cast(Of ToolStripItem)(), Function(m) CStr(m.Tag) = notitle)
               End Sub)

        Ui.OpenLens("Lenses/cooke.miviro")
        from = Ui.Messages.Count
        Dim saveDialog As Form = Nothing
        ' This handler captures any form shown and closes it at once, so a save dialog could not
        ' block the test.
        Ui.Dialogs.Enqueue(Sub(f)
                               saveDialog = f
                               f.Close()
                           End Sub)
        Ui.Run(Sub() main.HozonWithNamae(5).PerformClick())
        ' Clearing the queue stops an unused handler from catching a dialog in a later test.
        Ui.Dialogs.Clear()
        Assert.Equal("Not available for Unregistered user.", Said(from))
        ' Null proves that Save As refused before any save dialog appeared.
        Assert.Null(saveDialog)
        CloseEditor()
    End Sub
End Class
