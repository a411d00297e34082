Public Class CrawlerReportTests
    Implements IClassFixture(Of SiteHost)

    Private Const Page As String = "cyneVik/HKB/HKB_Crawler.aspx"
    Private ReadOnly site As SiteHost

    Private Shared Function Visit(page As String, raw As String, count As Integer, day As Date) As String
        Return "<Bot_VisitData><Landing_Page>http://localhost" & page & "</Landing_Page><RawData>" & raw & "</RawData><Source_IPAddress>10.0.0.9</Source_IPAddress><Visit_Date>" & day.ToString("yyyy-MM-dd") & "</Visit_Date><Visit_Time>10:00:00</Visit_Time><PageCount>" & count & "</PageCount></Bot_VisitData>"
    End Function

    Private Shared Function Bot(name As String, nameVersion As String, total As Integer, ParamArray visits As String()) As String
        Return "<Searchbot_Record><Bot_Name>" & name & "</Bot_Name><Bot_NameVersion>" & nameVersion & "</Bot_NameVersion><Bot_Version>2.1</Bot_Version><Bot_HelpUrl>http://example.org/bot</Bot_HelpUrl><TotalCount>" & total & "</TotalCount><Frequency>Hourly</Frequency>" & String.Concat(visits) & "</Searchbot_Record>"
    End Function

    Private Shared Function JournalEntry(page As String, day As Date) As String
        Return "<SearchBot_Record><Bot_Name>Google</Bot_Name><Bot_Name_Version>GoogleBot</Bot_Name_Version><Bot_Version>2.1</Bot_Version><Bot_Help_Url>http://example.org/bot</Bot_Help_Url><Visit_Date>" & day.ToString("yyyy-MM-dd") & "</Visit_Date><Visit_Time>10:00:00</Visit_Time><Landing_Page>http://localhost" & page & "</Landing_Page><RawData>Googlebot/2.1</RawData><Source_IPAddress>10.0.0.9</Source_IPAddress></SearchBot_Record>"
    End Function

    Public Sub New(site As SiteHost)
        Me.site = site
        Dim data As String = Path.Combine(site.SiteDir, "App_Data", "HKB")
        Dim today As Date = Date.Today
        File.WriteAllText(Path.Combine(data, "SearchBotRecord.xml"), "<?xml version=""1.0"" encoding=""utf-8""?><SearchBot_Record_Data Version=""2.0.0"">" &
            Bot("Google", "GoogleBot", 3, Visit("/a.aspx", "Googlebot/2.1", 2, today), Visit("/b.aspx", "Googlebot/2.1", 1, today)) &
            Bot("Ask", "Ask Jeeves/Teoma", 1, Visit("/c.aspx", "Ask Jeeves/Teoma", 1, today)) &
            Bot("Microsoft Bing", "MSNBot", 1, Visit("/d.aspx", "bingbot/2.0", 1, today)) &
            Bot("Yahoo", "Yahoo! Slurp", 2, Visit("/e.aspx", "Yahoo! Slurp", 1, today), Visit("/e.aspx?x=1", "Yahoo! Slurp", 1, today)) &
            "</SearchBot_Record_Data>")
        File.WriteAllText(Path.Combine(data, "SearchBotJournel.xml"), "<?xml version=""1.0"" encoding=""utf-8""?><SearchBot_Journel Version=""2.0.0"">" &
            JournalEntry("/j1.aspx", today) & JournalEntry("/j2.aspx", today.AddDays(-2)) & JournalEntry("/j3.aspx", today.AddDays(-10)) & "</SearchBot_Journel>")
    End Sub

    <Fact>
    Public Sub StatisticsReportsListEveryVisitWithItsCount()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Page)
            Dim all As String = PageText(html)
            Assert.Matches("/a\.aspx 2 GoogleBot", all)
            Assert.Matches("/b\.aspx 1 GoogleBot", all)
            Assert.Matches("/c\.aspx 1 Ask Jeeves/Teoma", all)
            ' The same page and agent twice is one row counted twice.
            Assert.Single(Text.RegularExpressions.Regex.Matches(all, "/e\.aspx \d+ Yahoo! Slurp"))
            Assert.Matches("/e\.aspx 2 Yahoo! Slurp", all)
            For Each report In {({"Google", "/a\.aspx 2 GoogleBot", "/d.aspx"}), ({"Ask", "/c\.aspx 1 Ask Jeeves/Teoma", "/a.aspx"}),
                                ({"Bing", "/d\.aspx 1 MSNBot", "/c.aspx"}), ({"Yahoo", "/e\.aspx 2 Yahoo! Slurp", "/d.aspx"})}
                Dim shown As String = Click(client, Page, html, "HKB_Crawler_ib_SE_CrawlerStatistics_" & report(0) & "_Report")
                Assert.Contains(report(0) & " Registered Crawlers - Page Statisitics by Visit", PageText(shown))
                Assert.Matches(report(1), PageText(shown))
                Assert.DoesNotContain(report(2), PageText(shown))
            Next
            ' The report buttons post back through the update panel, which shows the progress indicator meanwhile.
            Assert.Contains("Sys.UI._UpdateProgress, {""associatedUpdatePanelId"":""HKB_Crawler_updatePanel_HKB_Container""", html)
            Assert.Matches("<div id=""HKB_Crawler_UpdateProgress_Unified"" style=""display:none;"">[\s\S]*?requesting page data", html)
            ' The Google report's folders are its own, not the Bing report's.
            Dim google As String = Click(client, Page, html, "HKB_Crawler_ib_SE_CrawlerStatistics_Google_Report")
            Assert.Contains("id=""_panel_CR_SBN_GOOGLE_Folder_Container_", google)
            Assert.DoesNotContain("_panel_CR_SBN_BING_Folder_Container_", google)
        End Using
    End Sub

    <Fact>
    Public Sub JournalShowsTheLastSevenDays()
        Using client = site.NewClient()
            Dim text As String = PageText(Click(client, Page, Opened(client, Page), "HKB_Crawler_ib_SE_CrawlerJournel_7Day"))
            Assert.Contains("7 Day Crawler Capture Journel", text)
            Assert.Contains("/j1.aspx", text)
            Assert.Contains("/j2.aspx", text)
            Assert.DoesNotContain("/j3.aspx", text)
        End Using
    End Sub

    <Fact>
    Public Sub GraphButtonsDrawFreshImages()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Page)
            For Each graph In {({"HKB_Crawler_ib_SE_CrawlerCount_Graph", "HKB_CrawlerCount_BarGraph.png"}), ({"HKB_Crawler_ib_SE_CrawlerTimeLanded_Graph", "HKB_CrawlerCount_TimeGraph.png"})}
                Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, Redrawn(site, client, Page, html, graph(0), graph(1)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RobotsTxtIsShownOrMissedAndSitemapAdvised()
        Dim robots As String = Path.Combine(site.SiteDir, "robots.txt")
        Using client = site.NewClient()
            Dim html As String = Opened(client, Page)
            File.WriteAllText(robots, "User-agent: *" & vbLf & "Disallow: /private/")
            Assert.Contains("Disallow: /private/", PageText(Click(client, Page, html, "HKB_Crawler_ib_SE_RobotsTxt")))
            File.Delete(robots)
            Assert.Contains("Robots.Txt does not exist.", PageText(Click(client, Page, html, "HKB_Crawler_ib_SE_RobotsTxt")))
            Assert.Contains("SiteMap.xml does not exist.", PageText(Click(client, Page, html, "HKB_Crawler_ib_SE_SitemapXml")))
            File.WriteAllText(Path.Combine(site.SiteDir, "sitemap.xml"), "<urlset><url><loc>http://localhost/shop.aspx</loc></url></urlset>")
            ' The sitemap's markup shows as text.
            Assert.Contains("<urlset><url><loc>http://localhost/shop.aspx", PageText(Click(client, Page, html, "HKB_Crawler_ib_SE_SitemapXml")))
        End Using
    End Sub
End Class
