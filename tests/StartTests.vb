<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub FormOpensAndCloseButtonClosesIt()
        Dim form As New AdsStartHTML.AdsStart()
        form.Show()
        Assert.True(form.Visible)
        Assert.NotNull(form.Icon)
        CType(form.Controls("btnClose"), Button).PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub FallbackPageLiesBesideTheProgram()
        Dim folder As String = IO.Path.GetDirectoryName(New Uri(GetType(AdsStartHTML.AdsStart).Assembly.CodeBase).LocalPath)
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "img", "default.html")))
    End Sub

End Class
