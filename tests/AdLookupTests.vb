Public Class AdServersFixture
    Public Sub New()
        AdServices.AdServices.Start()
    End Sub
End Class

Public Class AdLookupTests
    Implements IClassFixture(Of AdServersFixture)

    <Fact>
    Public Sub FindsTheFirstServerThatAnswersThenLooksUpTheCountrysAd()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:8080/")
        Dim form As New AdsStartHTML.AdsStart()
        Assert.Equal("http://img1.avvendor.example/ads/", form.getRemoteLocation("default.html"))
        Assert.Equal("india.html", form.GetImgFileName("India"))
        Assert.Equal("", form.GetImgFileName("Atlantis"))
    End Sub

    <Fact>
    Public Sub NoServerWhenNothingAnswers()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9/")
        Assert.Equal("", New AdsStartHTML.AdsStart().getRemoteLocation("default.html"))
    End Sub

End Class
