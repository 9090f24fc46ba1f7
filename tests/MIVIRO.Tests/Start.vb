Public Class Start
    <Fact>
    Public Sub TrialUserReachesTheMainWindow()
        Ui.Start()
        Assert.Equal(1S, Ui.Run(Function() Global.MIVIRO.DEFINI.TrialFlag))
    End Sub
End Class
