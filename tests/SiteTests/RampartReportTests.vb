''' <summary>The rampart report, on data files written by the test.</summary>
Public Class RampartReportTests
    Implements IClassFixture(Of SiteHost)

    Private Const Page As String = "cyneVik/HKB/HKB_Rampart.aspx"
    Private ReadOnly site As SiteHost

    ''' <summary>
    ''' Overwrites a data file of the shared site, wrapping the body in the given root element with
    ''' its Version attribute.
    ''' </summary>
    Private Sub Write(file As String, root As String, body As String)
        IO.File.WriteAllText(Path.Combine(site.SiteDir, "App_Data", "HKB", file), "<?xml version=""1.0"" encoding=""utf-8""?><" & root & " Version=""2.0.0"">" & body & "</" & root & ">")
    End Sub

    ''' <summary>
    ''' The fields that blacklist entries, rampart records and journal entries share, with a fixed
    ''' address, type and notes.
    ''' </summary>
    Private Shared Function Agent(name As String, country As String) As String
        Return "<AgentName>" & name & "</AgentName><Source_IPAddress>10.1.1.1</Source_IPAddress><Country>" & country & "</Country><Type>Email Harvester</Type><Notes>noted</Notes>"
    End Function

    ''' <summary>
    ''' Builds a journal entry dated offset days from today at hour:30, with Raw_Data_Encoded
    ''' inserted before the address; for example, Attack("x", -2, 9) is dated two days back at
    ''' 09:30:00.
    ''' </summary>
    Private Shared Function Attack(name As String, offset As Integer, hour As Integer) As String
        Return "<RampartRecord>" & Agent(name, "NA").Replace("<Source_IPAddress>", "<Raw_Data_Encoded>" & name & "</Raw_Data_Encoded><Source_IPAddress>") & "<Date>" & Date.Today.AddDays(offset).ToString("yyyy-MM-dd") & "</Date><Time>" & hour.ToString("00") & ":30:00</Time></RampartRecord>"
    End Function

    ''' <summary>
    ''' This runs before each test, so every test starts from the same three files, whatever an
    ''' earlier test did.
    ''' </summary>
    Public Sub New(site As SiteHost)
        Me.site = site
        Write("CrawlerBlacklist.xml", "CrawlerBlacklistData", String.Concat({"alpha-bot", "beta-bot", "gamma-bot"}.Select(Function(n) "<CrawlerBlacklistRecord>" & Agent(n, "ZZ") & "</CrawlerBlacklistRecord>")))
        ' Each record's Count equals its day digit, so alpha-bot counts 2, beta-bot 3 and
        ' gamma-bot 4.
        Write("RampartRecord.xml", "RampartData", String.Concat({({"alpha-bot", "2"}), ({"beta-bot", "3"}), ({"gamma-bot", "4"})}.Select(Function(r) "<RampartRecord>" & Agent(r(0), "ZZ") & "<Date>2026-03-0" & r(1) & "</Date><Time>10:00:00</Time><Count>" & r(1) & "</Count><Frequency>Daily</Frequency></RampartRecord>")))
        ' The two entries from today fall at 09:30 and 21:30, one entry is two days old, and one
        ' is twelve days old.
        Write("RampartJournal.xml", "RampartJournal", Attack("first-today", 0, 9) & Attack("second-today", 0, 21) & Attack("two-days-ago", -2, 9) & Attack("long-ago", -12, 9))
    End Sub

    <Fact>
    Public Sub ReportsShowEveryRecordOfTheirFiles()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Page)
            Dim summary As String = PageText(html)
            ' 9 is the sum of the three Count values: 2 + 3 + 4.
            Assert.Contains("Crawler Attack Count: 9", summary)
            ' The last attack is gamma-bot's record, which has the latest of the three dates.
            Assert.Contains("Last Attack Date: " & New Date(2026, 3, 4).ToShortDateString(), summary)
            Dim blacklist As String = PageText(Click(client, Page, html, "HKB_Rampart_ib_SE_Blacklist_Report"))
            ' Each blacklist row shows the country before the agent, in file order.
            Assert.Matches("ZZ alpha-bot .* ZZ beta-bot .* ZZ gamma-bot", blacklist)
            Dim attacks As String = PageText(Click(client, Page, html, "HKB_Rampart_ib_SE_DirectAttacks_Report"))
            ' Each attack row shows the agent followed by its count, in file order.
            Assert.Matches("alpha-bot 2 .* beta-bot 3 .* gamma-bot 4 ", attacks)
        End Using
    End Sub

    <Fact>
    Public Sub JournalGroupsTheLastSevenDaysByDay()
        Using client = site.NewClient()
            ' Click returns only the refreshed update-panel markup, so the text checked is just
            ' the journal report.
            Dim journal As String = PageText(Click(client, Page, Opened(client, Page), "HKB_Rampart_ib_SE_AttackJournel_Report"))
            ' Day headings are built in the invariant culture, so the match does not depend on the
            ' machine's language.
            Dim today As String = Date.Today.ToString("dddd - MMMM dd, yyyy", Globalization.CultureInfo.InvariantCulture)
            Dim twoDaysAgo As String = Date.Today.AddDays(-2).ToString("dddd - MMMM dd, yyyy", Globalization.CultureInfo.InvariantCulture)
            ' Today's group comes first with both entries in time order, then the group from two
            ' days ago; yesterday has no entries and so no heading.
            Assert.Matches("Day " & today & " Open first-today .* second-today .* " & twoDaysAgo & " Open two-days-ago ", journal)
            ' The twelve-day-old entry lies outside the seven days the journal covers.
            Assert.DoesNotContain("long-ago", journal)
        End Using
    End Sub

    <Fact>
    Public Sub GraphButtonDrawsAFreshImage()
        Using client = site.NewClient()
            Dim html As String = Opened(client, Page)
            ' The same Redrawn check as the dashboard's graph buttons: the old file is deleted,
            ' the button is clicked, and the image is drawn anew.
            Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, Redrawn(site, client, Page, html, "HKB_Rampart_ib_SE_AttackTime_Graph", "HKB_Rampart_AttackTime.png"))
        End Using
    End Sub
End Class
