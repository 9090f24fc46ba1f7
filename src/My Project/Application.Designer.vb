Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MIVIRO.MIVIRO
        End Sub
    End Class
End Namespace
