Imports MIVIRO.DEFINI

Public Class Start
    ''' <summary>The start takes a new user's trial path, and File › Open reads a lens file into the grid.</summary>
    <Fact>
    Public Sub TrialUserOpensALensFile()
        Dim main = Ui.MainForm
        Assert.Equal(1S, Ui.Run(Function() TrialFlag))
        Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Unregistered user license works."))
        Ui.OpenLens("Lenses/cooke.miviro")
        Ui.Run(Sub()
                   Assert.Equal(7S, Msurf)
                   Assert.Equal(8, main.Lens.RowCount)
                   Assert.Equal("-158.650000", main.Lens.Item(0, 2).Value)
                   Assert.Equal("F2", main.Lens.Item(4, 3).Value)
                   Assert.Equal(1 / 21.25, cv(1), 12)
                   Assert.Equal(4.9, Th(2), 12)
               End Sub)
    End Sub

    ''' <summary>File › Calculator and File › NotePad start their host programs and leave the program running.</summary>
    <Fact>
    Public Sub CalculatorAndNotepadLeaveTheProgramRunning()
        Dim from = Ui.Messages.Count
        Ui.Run(Sub()
                   Ui.MainForm.Dentaku(7).PerformClick()
                   Ui.MainForm.Memocho(8).PerformClick()
               End Sub)
        Assert.Equal("", Ui.Said(from))
    End Sub
End Class
