Imports System.Diagnostics
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets

''' <summary>
''' Starts the site through host/start.sh (nginx + fastcgi-mono-server4) on a free loopback port,
''' from a fresh copy of the site folder, and stops it on Dispose.
''' </summary>
Public Class SiteHost
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly SiteDir As String
    Public ReadOnly Port As Integer
    Private ReadOnly host As Process

    Public Sub New()
        Root = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(Root, "host", "start.sh"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        Loop
        SiteDir = Path.Combine(Path.GetTempPath(), "hkb-site-" & Guid.NewGuid().ToString("N"))
        CopyTree(Path.Combine(Root, "site"), SiteDir)
        Port = FreePort()
        host = Process.Start(New ProcessStartInfo("bash", String.Format("""{0}"" {1} ""{2}""", Path.Combine(Root, "host", "start.sh"), Port, SiteDir)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        For i As Integer = 1 To 120
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    Private Shared Sub CopyTree(source As String, target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            ' Data recorded by earlier runs stays behind: only the shipped folders are copied.
            If Not f.Contains("App_Data") OrElse f.EndsWith(".gitkeep") Then File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(source)
            CopyTree(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        Do
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
            If p < 64000 Then
                Try
                    Dim l2 As New TcpListener(IPAddress.Loopback, p + 1000)
                    l2.Start()
                    l2.Stop()
                    Return p
                Catch ex As SocketException
                End Try
            End If
        Loop
    End Function

    ''' <summary>A client of its own (cookies kept, redirects not followed) for one visitor.</summary>
    Public Function NewClient() As HttpClient
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri("http://127.0.0.1:" & Port & "/"), .Timeout = TimeSpan.FromMinutes(3)}
    End Function

    Public Function GetText(url As String) As String
        Using c As HttpClient = NewClient()
            Return c.GetStringAsync(url).Result
        End Using
    End Function

    ''' <summary>
    ''' A data file of App_Data/HKB once it satisfies the condition: the site writes its files on
    ''' threads of its own, after the answer. Gives up after a minute and returns what is there.
    ''' </summary>
    Public Function Data(file As String, Optional condition As Func(Of XDocument, Boolean) = Nothing) As XDocument
        Dim doc As XDocument = Nothing
        For i As Integer = 1 To 240
            Try
                doc = XDocument.Load(Path.Combine(SiteDir, "App_Data", "HKB", file))
                If condition Is Nothing OrElse condition(doc) Then Return doc
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is Xml.XmlException
            End Try
            Threading.Thread.Sleep(250)
        Next
        Return doc
    End Function

    ''' <summary>Requests a page as a visitor with this agent, referrer and cookies would.</summary>
    Public Function Visit(client As HttpClient, page As String, agent As String, Optional referrer As String = Nothing) As HttpResponseMessage
        Dim request As New HttpRequestMessage(HttpMethod.Get, page)
        If agent IsNot Nothing Then request.Headers.TryAddWithoutValidation("User-Agent", agent)
        If referrer IsNot Nothing Then request.Headers.Referrer = New Uri(referrer)
        Return client.SendAsync(request).Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & host.Id).WaitForExit()
        host.WaitForExit(20000)
        Try
            Directory.Delete(SiteDir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' Posts an ASP.NET form back as a browser would: every hidden field of the page it came from,
''' plus the given fields; async adds the header of the ScriptManager's partial postbacks.
''' </summary>
Public Module WebForms
    Public Function PostBack(client As HttpClient, url As String, pageHtml As String, fields As Dictionary(Of String, String), Optional async As Boolean = False) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(pageHtml, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = Net.WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each f In fields
            form(f.Key) = f.Value
        Next
        Dim request As New HttpRequestMessage(HttpMethod.Post, url) With {.Content = New FormUrlEncodedContent(form)}
        If async Then request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Return client.SendAsync(request).Result
    End Function

    ''' <summary>Logs in as admin and returns the page's markup.</summary>
    Public Function Opened(client As HttpClient, page As String) As String
        Login(client, "admin", "0000")
        Return client.GetStringAsync(page).Result
    End Function

    ''' <summary>
    ''' Deletes a graph of cyneVik/HKB/images, clicks its button, checks that the answer shows it,
    ''' and returns the first four bytes of the file drawn anew (a PNG's are 89 50 4E 47).
    ''' </summary>
    Public Function Redrawn(site As SiteHost, client As HttpClient, page As String, pageHtml As String, button As String, image As String) As Byte()
        Dim file As String = Path.Combine(site.SiteDir, "cyneVik", "HKB", "images", image)
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Assert.Contains("src=""images/" & image & """", Click(client, page, pageHtml, button))
        Return IO.File.ReadAllBytes(file).Take(4).ToArray()
    End Function

    ''' <summary>The text a reader sees: markup and scripts left out, blanks collapsed.</summary>
    Public Function PageText(html As String) As String
        Dim t As String = Text.RegularExpressions.Regex.Replace(html, "<script.*?</script>|<[^>]+>", " ", Text.RegularExpressions.RegexOptions.Singleline)
        Return Text.RegularExpressions.Regex.Replace(Net.WebUtility.HtmlDecode(t), "\s+", " ")
    End Function

    ''' <summary>
    ''' Clicks an image button of the page as its ScriptManager does: an async postback naming the
    ''' innermost update panel around the button (the ScriptManager itself where that panel's
    ''' children are no triggers, or no panel holds it), and returns the markup of the update
    ''' panels the answer refreshes, which is all a browser shows of it.
    ''' </summary>
    Public Function Click(client As HttpClient, url As String, pageHtml As String, button As String) As String
        Dim controls = Text.RegularExpressions.Regex.Match(pageHtml, "_initialize\('([^']+)'[\s\S]*?_updateControls\(\[([^\]]*)\]")
        Dim target As String = controls.Groups(1).Value
        Dim at As Integer = pageHtml.IndexOf("id=""" & button & """")
        Dim innermost As Integer = -1
        For Each panel As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(controls.Groups(2).Value, "'([tf])([^']+)'")
            Dim start As Integer = pageHtml.IndexOf("<div id=""" & panel.Groups(2).Value.Replace("$", "_") & """")
            If start > innermost AndAlso start < at AndAlso DivEnd(pageHtml, start) > at Then
                innermost = start
                target = If(panel.Groups(1).Value = "t", panel.Groups(2).Value, controls.Groups(1).Value)
            End If
        Next
        Dim answer As String = PostBack(client, url, pageHtml, New Dictionary(Of String, String) From {
            {controls.Groups(1).Value, target & "|" & button}, {"__ASYNCPOST", "true"}, {button & ".x", "5"}, {button & ".y", "5"}}, True).Content.ReadAsStringAsync().Result
        ' The answer is a run of length|type|id|content| parts.
        Dim shown As New Text.StringBuilder
        Dim i As Integer = 0
        Do While i < answer.Length
            Dim parts As String() = answer.Substring(i).Split({"|"c}, 4)
            Dim length As Integer = Integer.Parse(parts(0))
            If parts(1) = "updatePanel" Then shown.Append(parts(3).Substring(0, length))
            i += parts(0).Length + parts(1).Length + parts(2).Length + 3 + length + 1
        Loop
        Return shown.ToString()
    End Function

    ''' <summary>Where the div that opens at start closes.</summary>
    Private Function DivEnd(html As String, start As Integer) As Integer
        Dim depth As Integer = 0
        For Each tag As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html.Substring(start), "<div\b|</div>")
            depth += If(tag.Value = "</div>", -1, 1)
            If depth = 0 Then Return start + tag.Index
        Next
        Return html.Length
    End Function

    ''' <summary>Submits the login form of HKB_Login.aspx and returns the answer.</summary>
    Public Function Login(client As HttpClient, user As String, token As String) As HttpResponseMessage
        Const page As String = "cyneVik/HKB/HKB_Login.aspx"
        Dim html As String = client.GetStringAsync(page).Result
        Return PostBack(client, page, html, New Dictionary(Of String, String) From {
            {"HKB_Login_txt_Login_Form_AccountName_Field", user},
            {"HKB_Login_txt_Login_Form_Password_Field", token},
            {"HKB_Login_bt_Login_Form_Submit", "enter"}})
    End Function
End Module
