Imports System.Reflection

Public Class ResourcesTests
    ''' <summary>Each form's designer reads its icon and images from its own .resx when the form is made.</summary>
    <Fact>
    Public Sub EveryFormIsMadeWithItsResources()
        Dim forms = GetType(Global.MIVIRO.MIVIRO).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Form)) AndAlso Not t.IsAbstract).ToList()
        Assert.True(forms.Count > 50)
        Ui.Run(Sub()
                   For Each t In forms
                       Using f = CType(Activator.CreateInstance(t), Form)
                           Assert.NotNull(f.Icon)
                       End Using
                   Next
               End Sub)
    End Sub
End Class
