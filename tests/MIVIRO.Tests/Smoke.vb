Public Class Smoke
    <Fact>
    Public Sub Builds()
        Assert.Equal("  abc", VB6.Format("abc", "@@@@@"))
    End Sub
End Class
