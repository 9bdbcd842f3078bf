<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub ProgramOpensItsWindowAndEndsWhenCloseIsClicked()
        Dim window As Form = Nothing
        Dim wasVisible, closed As Boolean
        Dim clickClose As EventHandler = Sub(sender, e)
                                             If window Is Nothing AndAlso Application.OpenForms.Count > 0 Then
                                                 window = Application.OpenForms(0)
                                                 wasVisible = window.Visible
                                                 CType(window.Controls("btnClose"), Button).PerformClick()
                                                 closed = window.IsDisposed
                                                 If Not closed Then Application.Exit()
                                             End If
                                         End Sub
        AddHandler Application.Idle, clickClose
        Dim exitCode As Integer = AppDomain.CurrentDomain.ExecuteAssembly(GetType(AdsStartHTML.AdsStart).Assembly.Location)
        RemoveHandler Application.Idle, clickClose
        Assert.Equal(0, exitCode)
        Assert.IsType(Of AdsStartHTML.AdsStart)(window)
        Assert.True(wasVisible)
        Assert.True(closed)
    End Sub

    <Fact>
    Public Sub FallbackPageLiesBesideTheProgram()
        Dim folder As String = IO.Path.GetDirectoryName(New Uri(GetType(AdsStartHTML.AdsStart).Assembly.CodeBase).LocalPath)
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "img", "default.html")))
    End Sub

End Class
