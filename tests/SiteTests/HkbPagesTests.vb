Imports System.Net

Public Class HkbPagesTests
    Implements IClassFixture(Of SiteHost)

    Private ReadOnly site As SiteHost

    Public Sub New(site As SiteHost)
        Me.site = site
    End Sub

    <Theory>
    <InlineData("HKB_Dashboard")>
    <InlineData("HKB_Crawler")>
    <InlineData("HKB_Landing")>
    <InlineData("HKB_Keyword")>
    <InlineData("HKB_Rampart")>
    Public Sub PagesRedirectToLoginWithoutASession(page As String)
        Using client = site.NewClient()
            Dim answer = client.GetAsync("cyneVik/HKB/" & page & ".aspx").Result
            Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
            Assert.EndsWith("/cyneVik/HKB/HKB_Login.aspx", answer.Headers.Location.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub EachPageOpensAfterLogin()
        Using client = site.NewClient()
            Dim answer = Login(client, "admin", "0000")
            Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
            Assert.EndsWith("HKB_Dashboard.aspx", answer.Headers.Location.ToString())
            For Each page As String In {"HKB_Dashboard", "HKB_Crawler", "HKB_Landing", "HKB_Keyword", "HKB_Rampart"}
                Dim opened = client.GetAsync("cyneVik/HKB/" & page & ".aspx").Result
                Assert.Equal(HttpStatusCode.OK, opened.StatusCode)
                Assert.Contains("id=""" & page & "_panel_HKB_Container""", opened.Content.ReadAsStringAsync().Result)
            Next
        End Using
    End Sub
End Class
