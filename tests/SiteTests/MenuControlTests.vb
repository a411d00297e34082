Public Class MenuControlTests
    Implements IClassFixture(Of SiteHost)

    Private ReadOnly site As SiteHost

    Public Sub New(site As SiteHost)
        Me.site = site
    End Sub

    <Fact>
    Public Sub ExamplePageShowsWebCustomControl1Text()
        Dim html As String = site.GetText("Default.aspx")
        Assert.Contains("<span id=""WebCustomControl1"">Hello from WebCustomControl1</span>", html)
    End Sub
End Class
