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

    <Theory>
    <InlineData("HKB_Dashboard", "HKB_Dashboard_ib_Website_Graph_View_PayPerClick")>
    <InlineData("HKB_Crawler", "HKB_Crawler_ib_SE_CrawlerStatistics_Google_Report")>
    <InlineData("HKB_Landing", "HKB_Landing_ib_SE_PayPerClicks_Count")>
    <InlineData("HKB_Keyword", "HKB_Keyword_ib_SE_RawData_Report")>
    <InlineData("HKB_Rampart", "HKB_Rampart_ib_SE_Blacklist_Report")>
    Public Sub PostbacksRedirectToLoginWithoutASession(page As String, button As String)
        Dim url As String = "cyneVik/HKB/" & page & ".aspx"
        Dim html As String
        Using signedIn = site.NewClient()
            html = Opened(signedIn, url)
        End Using
        Using client = site.NewClient()
            Dim answer = PostBack(client, url, html, New Dictionary(Of String, String) From {{button & ".x", "5"}, {button & ".y", "5"}})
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
