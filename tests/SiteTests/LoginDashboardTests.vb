Imports System.Net

Public Class LoginDashboardTests
    Implements IClassFixture(Of SiteHost)

    Private ReadOnly site As SiteHost

    Public Sub New(site As SiteHost)
        Me.site = site
    End Sub

    <Fact>
    Public Sub FirstLoginMakesTheCredentialsFileAndAdmitsAdmin()
        ' A separate host is started because the shared site may already hold a credentials file
        ' from other tests' logins, while this test needs a site that has none yet.
        Using fresh As New SiteHost(), client = fresh.NewClient()
            Dim credentials As String = Path.Combine(fresh.SiteDir, "App_Data", "HKB", "hkb_credentials.xml")
            Assert.False(File.Exists(credentials))
            ' The first login with these values must both create the credentials file and be
            ' accepted; the assertions below check each.
            Dim answer = Login(client, "admin", "0000")
            ' The client does not follow redirects, so acceptance shows up as the 302 itself, with
            ' the dashboard in Location.
            Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
            Assert.EndsWith("/cyneVik/HKB/HKB_Dashboard.aspx", answer.Headers.Location.ToString())
            Assert.Contains("admin", File.ReadAllText(credentials))
            ' The client keeps the session cookie from the login, so the dashboard answers 200
            ' instead of redirecting.
            Assert.Equal(HttpStatusCode.OK, client.GetAsync("cyneVik/HKB/HKB_Dashboard.aspx").Result.StatusCode)
        End Using
    End Sub

    <Fact>
    Public Sub WrongTokenOrEmptyFieldIsRefused()
        Using client = site.NewClient()
            ' Three refusals are tried: a wrong token, an empty token and an empty account name.
            For Each attempt In {({"admin", "9999"}), ({"admin", ""}), ({"", "0000"})}
                Dim answer = Login(client, attempt(0), attempt(1))
                ' A refused login stays on the login page with status 200 and the message, never a
                ' redirect.
                Assert.Equal(HttpStatusCode.OK, answer.StatusCode)
                Assert.Contains("your credentials are not valid for access", answer.Content.ReadAsStringAsync().Result)
            Next
            ' After only failed attempts the client has no session, so the dashboard still
            ' redirects.
            Assert.Equal(HttpStatusCode.Found, client.GetAsync("cyneVik/HKB/HKB_Dashboard.aspx").Result.StatusCode)
        End Using
    End Sub

    <Fact>
    Public Sub DashboardCountsTodaysRecordsAndRedrawsItsGraph()
        Dim today As String = Date.Today.ToString("yyyy-MM-dd")
        Dim yesterday As String = Date.Today.AddDays(-1).ToString("yyyy-MM-dd")
        Dim entry As Func(Of String, String, String) = Function(keywords, day) "<LandingJournel><LandingPage>/shop.aspx</LandingPage><SearchEngine>google.com</SearchEngine><Keyword_String>" & keywords & "</Keyword_String><Raw_Data>https://www.google.com/search?q=" & keywords & "</Raw_Data><Date>" & day & "</Date><Time>10:00:00</Time><Index>1</Index><Source_IPAddress>10.0.0.1</Source_IPAddress></LandingJournel>"
        ' This overwrites the journal of the shared site with two landings from today and one from
        ' yesterday.
        File.WriteAllText(Path.Combine(site.SiteDir, "App_Data", "HKB", "LandingJournel.xml"), "<?xml version=""1.0"" encoding=""utf-8""?><LandingJournelData Version=""2.0.0"">" & entry("alpha", today) & entry("beta", today) & entry("gamma", yesterday) & "</LandingJournelData>")
        Using client = site.NewClient()
            Login(client, "admin", "0000")
            Dim html As String = client.GetStringAsync("cyneVik/HKB/HKB_Dashboard.aspx").Result
            ' The count is 2: alpha and beta are today's records, and gamma is not counted because
            ' it is from yesterday.
            Assert.Matches("id=""HKB_Dashboard_lbl_WL_Organic_Landings_Field""[^>]*>2<", html)
            Assert.Matches("id=""HKB_Dashboard_lbl_WL_Direct_Landings_Field""[^>]*>0<", html)
            ' The search is cut to the text from the report container onward, so the bracketed
            ' keywords must appear inside the report.
            Dim report As String = html.Substring(html.IndexOf("HKB_Dashboard_panel_DB_C_LJR_Container"))
            Assert.Contains("[alpha]", report)
            Assert.Contains("[beta]", report)
            Assert.DoesNotContain("[gamma]", html)

            ' Each view of the website graph is a picture of its own, or the browser keeps showing the one it has.
            For Each view In {({"PayPerClick", "HKB_DB_Website_Graph_PayPerClick.png"}), ({"Backlinks", "HKB_DB_Website_Graph_Backlinks.png"}), ({"Organic", "HKB_DB_Website_Graph.png"})}
                Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, Redrawn(site, client, "cyneVik/HKB/HKB_Dashboard.aspx", html, "HKB_Dashboard_ib_Website_Graph_View_" & view(0), view(1)))
            Next
            ' The graphs fit the dashboard's 400 x 214 cells (PNG header width and height), or they cover the buttons beneath them.
            Dim size As Byte() = File.ReadAllBytes(Path.Combine(site.SiteDir, "cyneVik", "HKB", "images", "HKB_DB_Website_Graph.png")).Skip(16).Take(8).ToArray()
            Assert.Equal(New Byte() {0, 0, 1, &H90, 0, 0, 0, &HD6}, size)
            Assert.Equal("image/png", client.GetAsync("cyneVik/HKB/images/HKB_DB_Website_Graph.png").Result.Content.Headers.ContentType.MediaType)
        End Using
    End Sub
End Class
