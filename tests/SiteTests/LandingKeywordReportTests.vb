''' <summary>The landing and keyword reports, on data files written by the test.</summary>
Public Class LandingKeywordReportTests
    Implements IClassFixture(Of SiteHost)

    Private Const Landing As String = "cyneVik/HKB/HKB_Landing.aspx"
    Private Const Keyword As String = "cyneVik/HKB/HKB_Keyword.aspx"
    Private Const LongPage As String = "/catalogue/a-page-whose-own-name-is-far-longer-than-the-report-column-allows-for-a-page.aspx"
    ''' <summary>
    ''' The shared host from the class fixture. SiteDir is a fresh copy of the site in which
    ''' App_Data keeps only .gitkeep files, so the files the constructor writes are the only report
    ''' data these tests see.
    ''' </summary>
    Private ReadOnly site As SiteHost

    Private Sub Write(file As String, root As String, body As String)
        ' Replaces the whole data file under App_Data/HKB with an XML document. Its root element,
        ' tagged Version="2.0.0", wraps the given records; calling it again for the same file
        ' overwrites the earlier records.
        IO.File.WriteAllText(Path.Combine(site.SiteDir, "App_Data", "HKB", file), "<?xml version=""1.0"" encoding=""utf-8""?><" & root & " Version=""2.0.0"">" & body & "</" & root & ">")
    End Sub

    Private Shared Function Day(offset As Integer) As String
        ' Dates count from today in yyyy-MM-dd, so the expected results hold on any run day.
        ' Offsets 0, -1 and -3 land inside the reports' recent windows, and -12 lands outside
        ' them.
        Return Date.Today.AddDays(offset).ToString("yyyy-MM-dd")
    End Function

    Private Shared Function Journal(page As String, keywords As String, offset As Integer) As String
        Return "<LandingJournel><LandingPage>http://localhost" & page & "</LandingPage><SearchEngine>google.com</SearchEngine><Keyword_String>" & keywords & "</Keyword_String><Raw_Data>https://www.google.com/search?q=" & keywords & "</Raw_Data><Date>" & Day(offset) & "</Date><Time>10:00:00</Time><Index>1</Index><Source_IPAddress>10.0.0.1</Source_IPAddress></LandingJournel>"
    End Function

    Private Shared Function Paid(campaign As String, offset As Integer, Optional query As String = Nothing) As String
        ' Without a query, the referrer ends in gclid=<campaign>. A given query replaces that part
        ' entirely, as in the ad-only record, whose referrer carries only adurl.
        Return "<PayPerClick_Record><SearchEngine>google.com</SearchEngine><Campaign>" & campaign & "</Campaign><URL_Referrer>https://www.google.com/aclk?" & If(query, "gclid=" & campaign) & "</URL_Referrer><LandingPage>/shop.aspx</LandingPage><DateLanded>" & Day(offset) & "</DateLanded><TimeLanded>10:00:00</TimeLanded><IPAddress>10.0.0.2</IPAddress></PayPerClick_Record>"
    End Function

    Private Shared Function Link(site As String, offset As Integer) As String
        ' The site name fills both the website and the campaign, which is why the back-link report
        ' shows it in brackets.
        Return "<BackLink_Record><BackLink_Website>" & site & "</BackLink_Website><Campaign>" & site & "</Campaign><URL_Referrer>http://" & site & "/links.html</URL_Referrer><LandingPage>http://localhost/shop.aspx?clid=1</LandingPage><DateLanded>" & Day(offset) & "</DateLanded><TimeLanded>10:00:00</TimeLanded><IPAddress>10.0.0.3</IPAddress></BackLink_Record>"
    End Function

    Private Shared Function Keywords(page As String, ParamArray words As String()) As String
        ' Builds one Landing_Record per page, with one Keyword_Record per word.
        ' Keywords("/about.aspx", "") yields a single empty keyword, which the report shows as "[
        ' ]".
        Return "<Landing_Record><LandingPage>http://localhost" & page & "</LandingPage><SearchEngine>google.com</SearchEngine><FirstLanding>" & Day(0) & "</FirstLanding><RawData>https://www.google.com/</RawData>" &
            String.Concat(words.Select(Function(w) "<Keyword_Record><Keyword>" & w & "</Keyword><Count>1</Count><SearchEngine>google.com</SearchEngine><RawData>https://www.google.com/search?q=" & w & "</RawData><DateLanded>" & Day(0) & "</DateLanded></Keyword_Record>")) & "</Landing_Record>"
    End Function

    Public Sub New(site As SiteHost)
        Me.site = site
        ' Shop has 1 bounce in 4 landings, giving 25%, and blog has 2 in 2, giving 100%. Their
        ' page views, 9 and 2, make the total of 11 in the click-through report.
        Write("BounceRate.xml", "BounceRateData",
              "<BounceRateRecord><LandingPage>localhost/shop.aspx</LandingPage><LandingCount>4</LandingCount><BounceCount>1</BounceCount><PageViews>9</PageViews></BounceRateRecord>" &
              "<BounceRateRecord><LandingPage>localhost/blog.aspx</LandingPage><LandingCount>2</LandingCount><BounceCount>2</BounceCount><PageViews>2</PageViews></BounceRateRecord>")
        Write("LandingJournel.xml", "LandingJournelData", Journal("/shop.aspx", "red shoes", 0) & Journal("/blog.aspx", "shoe care", -3) & Journal("/old.aspx", "old news", -12))
        Write("PayPerClick.xml", "HKB_PayPerClick", Paid("spring-sale", 0) & Paid("winter-sale", -12) & Paid("ad-only", 0, "adurl=http://shop.example/"))
        Write("BackLink.xml", "HKB_BackLink", Link("partner.example.org", -1) & Link("old.example.org", -12))
        ' LongPage is longer than the keyword report's column, so the report has to shorten it.
        Write("LandingKeyword.xml", "Landing_Keyword_Data", Keywords("/shop.aspx", "red shoes", "blue shoes") & Keywords("/about.aspx", "") & Keywords(LongPage, "spring collection"))
    End Sub

    <Fact>
    Public Sub LandingReportsShowWhatTheFilesHold()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Landing)
            ' Every Click posts back from the markup of the first load, so each report is drawn
            ' from the page's initial state, not from the one left by the previous click.
            Assert.Matches("/shop\.aspx - [\w ]+ 25% /blog\.aspx - [\w ]+ 100%", PageText(Click(client, Landing, html, "HKB_Landing_ib_SE_BounceRate_Count")))
            ' One row a page and the total: no blank row for the spare slot.
            Assert.Contains("Count /shop.aspx 9 /blog.aspx 2 Total Page Views 11", PageText(Click(client, Landing, html, "HKB_Landing_ib_SE_ClickThrough_Count")))
            Dim paidText As String = PageText(Click(client, Landing, html, "HKB_Landing_ib_SE_PayPerClicks_Count"))
            Assert.Contains("[spring-sale]", paidText)
            ' winter-sale landed 12 days ago, outside the window, while spring-sale landed today.
            Assert.DoesNotContain("winter-sale", paidText)
            ' An ad target without a search term still opens the query.
            Assert.Contains("https://www.google.com/aclk?adurl=http://shop.example/", paidText)
            Dim linkText As String = PageText(Click(client, Landing, html, "HKB_Landing_ib_SE_BackLinks_Count"))
            Assert.Contains("[partner.example.org]", linkText)
            ' old.example.org landed 12 days ago, so only the partner site from yesterday is
            ' listed.
            Assert.DoesNotContain("old.example.org", linkText)
            Dim journalText As String = PageText(Click(client, Landing, html, "HKB_Landing_ib_SE_LandingJournel_7Day"))
            Assert.Contains("[red shoes]", journalText)
            Assert.Contains("[shoe care]", journalText)
            ' The seven-day journal keeps the entries from today and three days ago and drops the
            ' one from twelve days ago.
            Assert.DoesNotContain("old news", journalText)
        End Using
    End Sub

    <Fact>
    Public Sub LandingGraphButtonsDrawFreshImages()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Landing)
            ' Each pair is a button-id suffix and the image file under cyneVik/HKB/images that the
            ' button must draw.
            For Each graph In {({"PageLanding_Count", "HKB_LandingCount_BarGraph.png"}), ({"TimeLanded_Graph", "HKB_LandingCount_TimeGraph.png"}),
                               ({"Page_Graph_30Day", "HKB_LandingCount_30DayGraph.png"}), ({"PayPerClick_Time", "HKB_PayPerClicks_TimeGraph.png"}),
                               ({"BackLink_Time", "HKB_BackLinks_TimeGraph.png"})}
                ' Redrawn deletes the image before clicking, so a match proves the click wrote a
                ' new file rather than finding an old one.
                Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, Redrawn(site, client, Landing, html, "HKB_Landing_ib_SE_" & graph(0), graph(1)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub KeywordReportListsEachPagesOwnKeywords()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Keyword)
            Dim text As String = PageText(Click(client, Keyword, html, "HKB_Keyword_ib_SE_RawData_Report"))
            ' Pages in order, each with its own keywords; a long name is shortened to its last 61 characters.
            Assert.Contains("/about.aspx Open [ ], ...e-is-far-longer-than-the-report-column-allows-for-a-page.aspx Open [ spring collection ], /shop.aspx Open [ blue shoes ], [ red shoes ],", text)
            Dim journal As String = PageText(Click(client, Keyword, html, "HKB_Keyword_ib_SE_KeywordJournel_7Day"))
            Assert.Contains("red shoes ]", journal)
            Assert.Contains("shoe care ]", journal)
            ' Only the journal records hold "shoe care" and "old news", so this report is drawn
            ' from them with the same window as the landing journal.
            Assert.DoesNotContain("old news", journal)
        End Using
    End Sub
End Class
