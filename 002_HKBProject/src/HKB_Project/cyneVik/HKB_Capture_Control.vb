' Server control for ASP.NET pages that records how each visitor arrived and can also draw a
' themed badge bar. OnInit builds the child controls, and Render writes them without a wrapping
' tag. The children are two HTML comment literals and, when HKB_ShowCaptureProgram is True, a
' container panel with a dashboard link on the left and an optional sponsor link on the right.
' OnLoad then checks the referrer in a fixed order: a clid backlink, then pay-per-click markers,
' then a table of known search-engine hosts, which runs only when the code left by the earlier
' checks is 0 and the crawler test passes. Each detector calls Check_For_FilesAndFolders before
' handing data to the journal, count and keyword classes. Theme, sponsor, z-index and visibility
' settings live in ViewState-backed properties that these steps read.
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Web.UI.ScriptManager
Imports System.Web.UI.UpdatePanel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports cyneVik.HKB_Project

Namespace HKB_Project.cyneVik
    ''' <summary>
    ''' WebControl whose real work happens in page lifecycle overrides rather than in drawing code:
    ''' OnInit builds the children, OnLoad records the visit, and Render only writes what OnInit
    ''' built. ToolboxData supplies the tag that the designer inserts when the control is dropped
    ''' from the toolbox, and Text is the default property shown in the property grid.
    ''' </summary>
    <DefaultProperty("Text"), ToolboxData("<{0}:HKB_Capture_Control runat=server></{0}:HKB_Capture_Control>")> _
    Public Class HKB_Capture_Control
        Inherits System.Web.UI.WebControls.WebControl


#Region "cyneVik Variables"
        ''' <summary>
        ''' Root panel of the visible bar; OnInit and RenderDesignMode replace it each time they
        ''' build, and it stays Nothing on a build where HKB_ShowCaptureProgram is False.
        ''' </summary>
        Private panelContainer As Panel
        ''' <summary>
        ''' Sponsor link built by the Powered_By switch; it is replaced on each build that picks a
        ''' sponsor, and is not touched when the choice is none.
        ''' </summary>
        Private img_PoweredBy As HyperLink
        Private MySearchEngine() As SearchCountDataSearchEngine
        Private MyLandingRecord() As LandingRecordDataLandingRecord
        Private MyLandingJournel() As LandingJournelDataLandingJournel
        Private MyLandingKeywordPage() As Landing_Keyword_DataLanding_Record
        Private MySearchBotRecord() As SearchBot_Record_DataSearchbot_Record

        Private lblHttpRefer As Label
        Private lblKeywords As Label
        Private lblKeywordDetected As Label
        Private lblStatus_Field As Label
        Private hl_cyneVik As HyperLink
        Private hl_botCatcher As HyperLink
        Private UpdatePanel_BotCatcher As UpdatePanel
        Private panelReport As Panel
        Private panelKeywords As Panel
        Private panelKeywordContainer As Panel
        ''' <summary>
        ''' Per-engine image fields that LoadUpBarGraphs points at picture files; each must already
        ''' hold an Image instance before that method runs, since assigning ImageUrl on Nothing
        ''' throws.
        ''' </summary>
        Private imgGoogle, imgYahoo, imgAsk, imgAol, imgExcite, imgBing, imgCuil, imgYandex, imgAlexa, imgExalead, imgBaidu, imgVoila_JP, imgSogou, imgOther As Image
        Private lblCount_Field As Label

#End Region

#Region "RenderContent - Data"

        'RenderContent gets called repeatedly whenever a page is displayed.  Perform as little work as possible here.
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' A live request has a Context, so the base RenderContents writes the children that
            ' OnInit added. Overriding Render instead of RenderContents also means the outer span
            ' tag that WebControl normally wraps around its content is not emitted.
            If Not Me.Context Is Nothing Then
                RenderContents(writer)
            Else
                ' Without a request context the bar is rebuilt and written directly by
                ' RenderDesignMode, which does not depend on OnInit having run.
                RenderDesignMode(writer)
            End If
        End Sub

        ''' <summary>
        ''' Builds the control tree for each request. View state is restored only after Init, so
        ''' Page_Theme, Powered_By, HKB_ShowCaptureProgram and ZIndex_Value read here carry the
        ''' values set in markup or by code that ran before Init, not values saved on an earlier
        ''' postback.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            ' Clearing first keeps a repeated call from stacking a second copy of the comment
            ' literals and panels in Controls.
            Controls.Clear()

            ' GetWebResourceUrl turns names of images embedded in the assembly into URLs served by
            ' the resource handler; the type passed identifies the assembly that holds them.
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim My_CaptureBadge, My_CaptureBackground, Caption_Text, Caption_Color_Text As String
            Dim ice5CyneVik, obvazo As String

            My_CaptureBadge = Nothing
            My_CaptureBackground = Nothing

            Caption_Text = Nothing
            Caption_Color_Text = Nothing
            obvazo = Nothing
            ice5CyneVik = Nothing


            ' Each theme picks its own badge and background image, while the two sponsor images
            ' are the same for all four themes and the caption strings stay empty. A stored value
            ' outside the enum matches no case and leaves every image URL Nothing.
            Select Case Page_Theme
                Case HKB_Capture_Control._Page_Theme.White
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_White.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_White.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Black
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Black.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Black.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Silver
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Silver.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Silver.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Gold
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Gold.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Gold.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
            End Select

            ''Try to see if the Crawler can be detected
            Dim module_SearchCrawler_Detected As Boolean = False
            ' Browser.Crawler comes from ASP.NET's browser capability data for the request's user
            ' agent; this value is used only in the HTML comment below and does not gate anything
            ' in this method.
            module_SearchCrawler_Detected = Me.Context.Request.Browser.Crawler

            Dim commentline01 As LiteralControl = New LiteralControl
            ' The comment literals are added before the HKB_ShowCaptureProgram test, so they are
            ' written to the page even when the visible bar is turned off.
            commentline01.Text = "<!-- HKB Project Retail Version V2013 for ASP.NET 4.0 -->" & vbNewLine
            Me.Controls.Add(commentline01)

            Dim commentline02 As LiteralControl = New LiteralControl
            ' The comment embeds True or False from the crawler flag, followed by the same fixed
            ' text in both cases.
            commentline02.Text = "<!-- cyneVik.HKB V2013 - SearchBot Detector Registers " & module_SearchCrawler_Detected.ToString & " - Regular Browser Detected, must be human -->" & vbNewLine
            Me.Controls.Add(commentline02)

            ' With the flag False, which is its value when never set, no panel is built and Render
            ' writes only the two comment literals.
            If HKB_ShowCaptureProgram = True Then

                panelContainer = New Panel
                With panelContainer
                    ' The panel id is the control ID plus a suffix; when ID is Nothing, VB string
                    ' concatenation treats it as empty and the id becomes the bare suffix.
                    .Attributes.Add("id", Me.ID & "_panel_HKB_Capture")
                    ' Copying Visible means a control hidden in markup also hides its bar; the
                    ' theme background repeats horizontally across the full width.
                    .Visible = Me.Visible
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    ' ZIndex_Value goes into the style exactly as stored; when it was never set it
                    ' is an empty string.
                    .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex_Value)
                    .Style.Add(HtmlTextWriterStyle.Margin, "0 auto")
                    .Style.Add(HtmlTextWriterStyle.BackgroundImage, My_CaptureBackground)
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add("background-position", "left center")
                    .Style.Add("background-repeat", "repeat-x")
                End With
                Me.Controls.Add(panelContainer)

                ' Left half of the bar, floated left and cleared, holds the dashboard badge link.
                Dim panelCapture As Panel = New Panel
                With panelCapture
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    ' The widths of 49% here and 50% on the right panel add up to 99% of the
                    ' container.
                    .Style.Add(HtmlTextWriterStyle.Width, "49%")
                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                    .Style.Add("float", "left")
                    .Style.Add("clear", "left")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                End With
                panelContainer.Controls.Add(panelCapture)

                ' With ImageUrl set, the HyperLink renders the badge image and uses Text as its
                ' alternate text; the app-relative link opens the dashboard login page in the same
                ' window.
                Dim capoSpoon As HyperLink = New HyperLink
                With capoSpoon
                    .Text = "HKB Project Dashboard"
                    .ImageUrl = My_CaptureBadge
                    .NavigateUrl = "~/cyneVik/HKB/HKB_Login.aspx"
                    .Target = "_self"
                End With
                panelCapture.Controls.Add(capoSpoon)

                ' Right half, aligned right, holds the sponsor link when Powered_By selects one
                ' and stays empty otherwise.
                Dim cyneVik_Panel As Panel = New Panel
                With cyneVik_Panel
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.Width, "50%")
                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                    .Style.Add("float", "left")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                End With
                panelContainer.Controls.Add(cyneVik_Panel)

                Dim li5commerce, cyneVik As String

                ' Powered_By chooses no link or one of two sponsor links. Both sponsor links carry
                ' the URL-encoded host of the current request as their clid query value, the same
                ' parameter name that Detector_Backlink looks for on incoming requests.
                Select Case Powered_By

                    ' none adds nothing, so the right panel renders as an empty floated block.
                    Case HKB_Capture_Control._PoweredBy.none

                    Case HKB_Capture_Control._PoweredBy.cyneVik
                        cyneVik = Nothing
                        ' Url.Host is the host name alone, without scheme, port or path; UrlEncode
                        ' escapes it so it can sit safely inside the query string.
                        cyneVik = Me.Context.Request.Url.Host
                        img_PoweredBy = New HyperLink
                        With img_PoweredBy
                            .NavigateUrl = "http://www.sponsor-one.example/?clid=" & Me.Context.Server.UrlEncode(cyneVik)
                            .ImageUrl = ice5CyneVik
                            .Attributes.Add("rel", "follow")
                        End With
                        cyneVik_Panel.Controls.Add(img_PoweredBy)


                    ' Same construction as the cyneVik case, with the second sponsor address and
                    ' the second sponsor image.
                    Case HKB_Capture_Control._PoweredBy.obvazo
                        li5commerce = Nothing
                        li5commerce = Me.Context.Request.Url.Host
                        img_PoweredBy = New HyperLink
                        With img_PoweredBy
                            .NavigateUrl = "http://www.sponsor-two.example/?clid=" & Me.Context.Server.UrlEncode(li5commerce)
                            .ImageUrl = obvazo
                            .Attributes.Add("rel", "follow")
                        End With
                        cyneVik_Panel.Controls.Add(img_PoweredBy)

                End Select
            End If
        End Sub

        ''' <summary>
        ''' Draws the bar straight to the writer for the designer. It rebuilds the tree much as
        ''' OnInit does, but with a 35px height, the control's Width instead of 100%, relative
        ''' positioning and the landing page as the link target. Only panelContainer is rendered at
        ''' the end, so the two comment literals it adds to Controls are never written.
        ''' </summary>
        Private Sub RenderDesignMode(ByVal writer As HtmlTextWriter)
            ' Clearing drops any children that OnInit added, so the rebuild below does not
            ' duplicate them.
            Controls.Clear()

            Dim csm As ClientScriptManager = Page.ClientScript
            Dim My_CaptureBadge, My_CaptureBackground, Caption_Text, Caption_Color_Text As String
            Dim ice5CyneVik, obvazo As String

            My_CaptureBadge = Nothing
            My_CaptureBackground = Nothing

            Caption_Text = Nothing
            Caption_Color_Text = Nothing
            obvazo = Nothing
            ice5CyneVik = Nothing

            Select Case Page_Theme
                Case HKB_Capture_Control._Page_Theme.White
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_White.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_White.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Black
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Black.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Black.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Silver
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Silver.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Silver.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
                Case HKB_Capture_Control._Page_Theme.Gold
                    My_CaptureBadge = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_CaptureBadge_Gold.png")
                    My_CaptureBackground = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.HKB_BG_Capture_Gold.png")
                    Caption_Text = ""
                    Caption_Color_Text = ""
                    obvazo = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_OBRERIA.png")
                    ice5CyneVik = csm.GetWebResourceUrl(Me.GetType(), "HKB_Project.PoweredBy_cyneVik.png")
            End Select
            ''Try to see if the Crawler can be detected
            Dim module_SearchCrawler_Detected As Boolean = False
            ' AndAlso stops before touching Request when Context is Nothing, so the flag is then
            ' False instead of raising an error.
            module_SearchCrawler_Detected = Me.Context IsNot Nothing AndAlso Me.Context.Request.Browser.Crawler

            Dim commentline01 As LiteralControl = New LiteralControl
            commentline01.Text = "<!-- HKB Project Retail Version 2013 for ASP.NET 4.0 -->" & vbNewLine
            Me.Controls.Add(commentline01)

            Dim commentline02 As LiteralControl = New LiteralControl
            commentline02.Text = "<!-- cyneVik.HKB V2013 - SearchBot Detector Registers " & module_SearchCrawler_Detected.ToString & " - Regular Browser Detected, must be human -->" & vbNewLine
            Me.Controls.Add(commentline02)

            If HKB_ShowCaptureProgram = True Then

                panelContainer = New Panel
                With panelContainer
                    .Attributes.Add("id", Me.ID & "_panel_HKB_Capture")
                    .Visible = Me.Visible
                    .Style.Add(HtmlTextWriterStyle.Height, "35px;")
                    ' Width.ToString gives the Unit text, such as 300px; an unset Width gives an
                    ' empty string for the style.
                    .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                    .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex_Value)
                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                    .Style.Add(HtmlTextWriterStyle.BackgroundImage, My_CaptureBackground)
                    .Style.Add("background-position", "left center")
                    .Style.Add("background-repeat", "repeat-x")
                End With
                Me.Controls.Add(panelContainer)

                Dim panelCapture As Panel = New Panel
                With panelCapture
                    .Style.Add(HtmlTextWriterStyle.Height, "35px;")
                    .Style.Add(HtmlTextWriterStyle.Width, "50%")
                    .Style.Add("float", "left")
                    .Style.Add("clear", "left")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                End With
                panelContainer.Controls.Add(panelCapture)

                Dim capoSpoon As HyperLink = New HyperLink
                With capoSpoon
                    .Text = "HKB Project Dashboard"
                    .ImageUrl = My_CaptureBadge
                    ' The design-time badge links to the landing page, while the live bar built in
                    ' OnInit links to the login page.
                    .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
                    .Target = "_self"
                End With
                panelCapture.Controls.Add(capoSpoon)

                Dim cyneVik_Panel As Panel = New Panel
                With cyneVik_Panel
                    .Style.Add(HtmlTextWriterStyle.Height, "35px;")
                    .Style.Add(HtmlTextWriterStyle.Width, "50%")
                    .Style.Add("float", "left")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                End With
                panelContainer.Controls.Add(cyneVik_Panel)

                Dim li5commerce, cyneVik As String

                Select Case Powered_By

                    Case HKB_Capture_Control._PoweredBy.none

                    Case HKB_Capture_Control._PoweredBy.cyneVik
                        cyneVik = Nothing
                        ' Reading Context.Request here needs a request context, just as OnInit
                        ' does.
                        cyneVik = Me.Context.Request.Url.Host
                        img_PoweredBy = New HyperLink
                        With img_PoweredBy
                            .NavigateUrl = "http://www.sponsor-one.example/?clid=" & Me.Context.Server.UrlEncode(cyneVik)
                            .ImageUrl = ice5CyneVik
                            .Attributes.Add("rel", "follow")
                        End With
                        cyneVik_Panel.Controls.Add(img_PoweredBy)


                    Case HKB_Capture_Control._PoweredBy.obvazo
                        li5commerce = Nothing
                        li5commerce = Me.Context.Request.Url.Host
                        img_PoweredBy = New HyperLink
                        With img_PoweredBy
                            .NavigateUrl = "http://www.sponsor-two.example/?clid=" & Me.Context.Server.UrlEncode(li5commerce)
                            .ImageUrl = obvazo
                            .Attributes.Add("rel", "follow")
                        End With
                        cyneVik_Panel.Controls.Add(img_PoweredBy)

                End Select


            End If
            ' Only the container is written; when the flag is False no panel was built in this
            ' call and nothing is rendered.
            If HKB_ShowCaptureProgram = True Then panelContainer.RenderControl(writer)
        End Sub

        ''' <summary>
        ''' Records the current visit, once per page load. It builds the page address, then runs the
        ''' backlink check and the pay-per-click check, and the integer left in result decides
        ''' whether the search-engine check runs.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)

            Dim csm As ClientScriptManager = Page.ClientScript
            Dim result As Integer
            Dim m_Page_Url, uri, My_CaptureBadge, QueryString, m_Domain_Name, UrlReferer As String
            Dim controlType As Type = Me.GetType()
            uri = ""
            My_CaptureBadge = ""
            UrlReferer = ""
            QueryString = ""
            m_Page_Url = ""
            m_Domain_Name = Nothing


            ' Verify that the current context is a URL
            If (Not System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") Is Nothing) Then
                uri = "http://" + System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME")
                If Not (Me.Context.Request.ServerVariables("URL") Is Nothing) Then
                    'Parse variables
                    uri = uri & System.Web.HttpContext.Current.Request.ServerVariables("URL")
                    m_Page_Url = System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") & System.Web.HttpContext.Current.Request.ServerVariables("URL")

                    If (Not System.Web.HttpContext.Current.Request.QueryString Is Nothing) Then
                        ' QueryString.ToString gives the collection in name=value&name=value form,
                        ' so a request without a query leaves it empty and no question mark is
                        ' appended.
                        QueryString = System.Web.HttpContext.Current.Request.QueryString.ToString
                        If QueryString <> "" Then
                            uri = uri & "?" & QueryString
                        End If
                    End If
                End If
            End If

            ' 0 means no referral was classified; 1 or 2 from either detector stops the
            ' search-engine step further down.
            result = 0
            ' Only requests with a referrer reach the backlink check; the full page address, the
            ' current query and the referrer are handed over as strings.
            If Me.Context.Request.UrlReferrer IsNot Nothing AndAlso System.Web.HttpContext.Current.Request.QueryString.ToString() IsNot Nothing Then

                UrlReferer = Me.Context.Request.UrlReferrer.ToString()
                QueryString = System.Web.HttpContext.Current.Request.QueryString.ToString()

                ' Check Backlink Traffic
                result = Detector_Backlink(uri, QueryString, UrlReferer)
            End If


            ' Check Ad Back Traffic
            If Not (System.Web.HttpContext.Current.Request.UrlReferrer Is Nothing) And Not (System.Web.HttpContext.Current.Request.ServerVariables("URL") Is Nothing) Then
                ' Both null tests above are evaluated because And does not short-circuit; each is
                ' a plain null check, so that raises no error. Whenever a referrer is present this
                ' check runs after the backlink one, and its result replaces the backlink result.
                Dim m_Url_Referer, m_Page_Url_Final As String

                m_Url_Referer = (System.Web.HttpContext.Current.Request.UrlReferrer.ToString())
                ' The landing value passed is the path alone from the URL server variable, and the
                ' referrer is the full referring address that is searched for ad markers.
                m_Page_Url_Final = System.Web.HttpContext.Current.Request.ServerVariables("URL")


                'Process the PayPerClick Page Information
                result = Detector_PayPerClick(m_Page_Url_Final, m_Url_Referer)
            End If

            ' Check Search Engine Presence
            If result = 0 Then
                ' A backlink hit whose referrer carries no ad marker gets 0 back from the
                ' pay-per-click check, so it still reaches this step. A new crawler object is made
                ' for each request, and when searchCrawler_Detection returns True nothing further
                ' is recorded for the visit.
                Dim SearchCrawler_Class As New HKB_Capture_Crawler_Class


                ' Try to see if the Crawler can be detected
                If Not SearchCrawler_Class.searchCrawler_Detection() Then
                    ' Detector_SearchEngine writes the engine count and keywords itself. It
                    ' returns the text nothing when there is no referrer, and otherwise the host
                    ' the regex extracted. Both kinds of value pass the test below, so direct
                    ' visits and unknown referrers still get browser and bounce records.
                    m_Domain_Name = Detector_SearchEngine()
                    ' If Search Engine is not empty and then record browser info

                    If m_Domain_Name <> "-" And m_Domain_Name <> "--" Then

                        'Record the Browser Information
                        Dim SearchBrowser_Class As New HKB_Capture_Browser_Class

                        ' The browser record is written before the bounce record for the same
                        ' visit.
                        SearchBrowser_Class.capture_BrowserAgent()

                        ' Record the page address of the referring external page, so that
                        ' visitors arriving from a search engine or an external page can be
                        ' followed for their bounce rate.
                        Dim SearchRate_Class As New HKB_Capture_Bounce_Class

                        ' The bounce record receives the returned host and m_Page_Url, which holds
                        ' the server name and path without the query string.
                        SearchRate_Class.Capture_BounceRate(m_Domain_Name, m_Page_Url)
                    End If

                End If
            End If
        End Sub

#End Region

#Region "Page Post_Backs"

        ''' <summary>
        ''' Returns 1 after writing a backlink journal entry when the current query holds a clid
        ''' value, and 0 otherwise. The three inputs arrive as plain strings and are URL-decoded
        ''' here, so the referrer and landing address are stored decoded.
        ''' </summary>
        Private Function Detector_Backlink(ByVal m_LandingPage_Encoded As String, ByVal m_QueryString_Encoded As String, ByVal m_Url_Referer_Encoded As String) As Integer
            Dim result As New Integer

            Dim LandingPage, QueryString, UrlReferrer As String
            Dim bool_IsCrawl As Boolean
            Dim m_Variable_Name, m_Variable_Value As String

            ' Load up variables

            bool_IsCrawl = False
            result = 0
            LandingPage = Nothing
            QueryString = Nothing
            UrlReferrer = Nothing
            m_Variable_Name = Nothing
            m_Variable_Value = Nothing

            ' An empty referrer skips all work. The Return sits in the Else branch, so this path
            ' ends the function with the Integer default of 0.
            If m_Url_Referer_Encoded.Length = 0 Then
                result = 0
            Else
                ' UrlDecode turns %xx escapes into characters and plus signs into spaces before
                ' the values are parsed and stored.
                LandingPage = HttpUtility.UrlDecode(m_LandingPage_Encoded)
                QueryString = HttpUtility.UrlDecode(m_QueryString_Encoded)
                UrlReferrer = HttpUtility.UrlDecode(m_Url_Referer_Encoded)

                ' Parse out the QueryString Values
                Dim myQuery = HttpUtility.ParseQueryString(QueryString)

                ' Verify if this is a backlink input
                If myQuery.HasKeys Then
                    ' Capture Unique Client Code
                    If myQuery("clid") IsNot Nothing Then
                        ' ParseQueryString splits the decoded query on ampersands and equals
                        ' signs, and HasKeys is False when no part has a name. Example:
                        ' clid=abc&x=1 gives name clid and value abc, which are journaled, and
                        ' result becomes 1; x=1 alone leaves result 0.
                        m_Variable_Name = "clid"
                        m_Variable_Value = myQuery("clid")
                        ' The records folder and files are made first on a new site.
                        Dim record_Capture_Class As New HKB_Capture_Class
                        record_Capture_Class.Check_For_FilesAndFolders()
                        Dim record_updateBacklinkRecord_Journal_Proc As New HKB_Capture_Update_Backlink_Record_Proc()
                        ' Arguments are the decoded referrer, the decoded landing address
                        ' including its query, the parameter name and its value.
                        record_updateBacklinkRecord_Journal_Proc.update_BacklinkRecord_Journal_XML(UrlReferrer, LandingPage, m_Variable_Name, m_Variable_Value)
                        record_updateBacklinkRecord_Journal_Proc = Nothing
                        result = 1
                    End If
                End If
                Return (result)
            End If
        End Function

        ''' <summary>
        ''' Decides whether the referrer is a paid-ad click. For a non-empty referrer it returns 1
        ''' when a known click-id parameter is in the referrer's query, 2 when only a known ad path
        ''' or marker appears in the referrer text, and 0 when neither does. Any match is written to
        ''' the pay-per-click journal before returning.
        ''' </summary>
        Private Function Detector_PayPerClick(ByVal m_LandingPage_Encoded As String, ByVal m_RawData_Encoded As String) As Integer
            Dim result As New Integer

            result = 0
            If m_RawData_Encoded.Length = 0 Then
                result = 1
            Else
                ' Populate 'globaly needed' Variables
                Dim Adwords_DataImport As Boolean
                Dim SearchEngine_Url, LandingPage, RawData, RawData_ReferalSource As String
                Dim bool_Insert As Boolean
                Dim m_Variable_Name, m_Variable_Value As String

                ' Load up variables
                Adwords_DataImport = False
                bool_Insert = False
                SearchEngine_Url = Nothing
                m_Variable_Name = Nothing
                m_Variable_Value = Nothing

                ' The landing path is decoded with the page's Server utility and the referrer with
                ' HttpUtility; the referrer keeps its original case for storage.
                LandingPage = System.Web.HttpContext.Current.Server.UrlDecode(m_LandingPage_Encoded)
                ' Only the text after the first question mark is parsed for parameters; with no
                ' question mark, IndexOf gives -1, so Substring(0) hands the whole referrer to the
                ' parser.
                RawData = HttpUtility.UrlDecode(m_RawData_Encoded)

                ' Populate: RawData_ReferalSource
                RawData_ReferalSource = ""

                ' Try to extract any Parameter Values in the URL
                ' Parse out the QueryString Values
                Dim myQuery = HttpUtility.ParseQueryString(RawData.Substring(RawData.IndexOf("?") + 1))

                ' Verify if this is an ad words input
                If myQuery.HasKeys Then

                    ' 1.  Capture the gclid - See if this is a paid advertisement
                    If myQuery("gclid") IsNot Nothing Then
                        ' The five parameter tests run one after another without Else, so when
                        ' several are present the last one wins. Example: a query holding both
                        ' gclid and yclid ends with source Yahoo Ads and name yclid. Every
                        ' parameter match sets result to 1.
                        m_Variable_Name = "gclid"
                        m_Variable_Value = myQuery("gclid")
                        ' Establish that they came from a ppc search Engine.
                        SearchEngine_Url = "google.com"
                        Adwords_DataImport = True
                        bool_Insert = True
                        result = 1
                        RawData_ReferalSource = "Google AdWords"
                    End If

                    ' adurl is filed as a Google AdWords click in the same way as gclid.
                    If myQuery("adurl") IsNot Nothing Then
                        m_Variable_Name = "adurl"
                        m_Variable_Value = myQuery("adurl")
                        ' Establish that they came from a ppc search Engine.
                        SearchEngine_Url = "google.com"
                        Adwords_DataImport = True
                        bool_Insert = True
                        result = 1
                        RawData_ReferalSource = "Google AdWords"
                    End If

                    ' 2.  Capture the bclid and ld - See if this is a paid advertisement
                    If myQuery("bclid") IsNot Nothing Then
                        m_Variable_Name = "bclid"
                        m_Variable_Value = myQuery("bclid")
                        ' Establish that they came from a ppc search Engine.
                        SearchEngine_Url = "bing.com"
                        Adwords_DataImport = True
                        bool_Insert = True
                        result = 1
                        RawData_ReferalSource = "Bing Ads"
                    End If

                    ' Check for Variable: ld
                    If myQuery("ld") IsNot Nothing Then
                        ' ld is filed as Bing Ads, the same as bclid.
                        m_Variable_Name = "ld"
                        m_Variable_Value = myQuery("ld")
                        ' Establish that they came from a ppc search Engine.
                        SearchEngine_Url = "bing.com"
                        Adwords_DataImport = True
                        bool_Insert = True
                        result = 1
                        RawData_ReferalSource = "Bing Ads"
                    End If

                    ' 3.  Capture yclid - See if this is a paid advertisement
                    If myQuery("yclid") IsNot Nothing Then
                        m_Variable_Name = "yclid"
                        m_Variable_Value = myQuery("yclid")
                        ' Establish that they came from a ppc search Engine.
                        SearchEngine_Url = "yahoo.com"
                        Adwords_DataImport = True
                        bool_Insert = True
                        result = 1
                        RawData_ReferalSource = "Yahoo Ads"
                    End If
                End If

                ' Try to extract any Parameter Values in the URL not in the String
                ' if the system hasn't found something yet to lock into.
                If Adwords_DataImport = False Then
                    ' Google Dynamic Links
                    If RawData.ToLower.Contains("/uds/afs") = True Then
                        ' Path markers are checked only when no click-id parameter matched. Each
                        ' marker match sets result to 2 and leaves m_Variable_Name and
                        ' m_Variable_Value as Nothing for the journal call. Later matches
                        ' overwrite earlier ones.
                        Adwords_DataImport = True
                        bool_Insert = True
                        SearchEngine_Url = "Google"
                        result = 2
                        RawData_ReferalSource = "Google AdWords"
                    End If

                    ' Google Dynamic Links
                    If RawData.ToLower.Contains("/aclk") = True Then
                        Adwords_DataImport = True
                        bool_Insert = True
                        SearchEngine_Url = "Google"
                        result = 2
                        RawData_ReferalSource = "Google AdWords"
                    End If

                    ' Google Ads Dynamic Links
                    If RawData.ToLower.Contains("/pagead/ads") = True Then
                        Adwords_DataImport = True
                        bool_Insert = True
                        ' The /pagead/ads marker is filed under the DoubleClick host rather than
                        ' under google.com.
                        SearchEngine_Url = "googleads.g.doubleclick.net"
                        result = 2
                        RawData_ReferalSource = "Google DoubleClick"
                    End If

                    ' Bing Dynamic Links
                    If RawData.ToLower.Contains("?ld") = True And Not RawData.Contains("yahoo/r/_ylt=") Then
                        ' Example: a referrer ending in ?ld=5 with no Yahoo redirect marker is
                        ' filed as bing.com with result 2.
                        Adwords_DataImport = True
                        bool_Insert = True
                        SearchEngine_Url = "bing.com"
                        result = 2
                        RawData_ReferalSource = "Bing Ads"
                    End If

                    ' Yahoo Dynamic Links - used for Ads
                    If RawData.ToLower.Contains("yahoo.com/r/_ylt=") Then
                        ' Tested last, a Yahoo redirect marker overrides any earlier marker match
                        ' in the same referrer.
                        Adwords_DataImport = True
                        bool_Insert = True
                        SearchEngine_Url = "yahoo.com"
                        result = 2
                        RawData_ReferalSource = "Yahoo Ads"
                    End If
                End If

                ' Nothing is written unless one of the tests matched. bool_Insert is set together
                ' with Adwords_DataImport in every branch, so the inner test passes whenever this
                ' one does.
                If Adwords_DataImport = True Then
                    Dim Record_Capture_Class As New HKB_Capture_Class

                    ' Sets the default Records, Report, Records, and System Folders
                    Record_Capture_Class.Check_For_FilesAndFolders()

                    'Record PayPerClick Information
                    If bool_Insert = True Then

                        Dim Record_UpdatePPC_Journal_Proc As New IXROZA_Capture_Update_PayPerClick_Journal_Proc()

                        ' Journal arguments are the engine host, the decoded referrer, the decoded
                        ' landing path, a readable source label, and the parameter name and value,
                        ' which are Nothing for marker matches.
                        Record_UpdatePPC_Journal_Proc.update_PayPerClick_Journal_XML(SearchEngine_Url, RawData, LandingPage, RawData_ReferalSource, m_Variable_Name, m_Variable_Value)
                        Record_UpdatePPC_Journal_Proc = Nothing
                    End If

                    Record_Capture_Class = Nothing

                End If

                ' This Return is reached only for a non-empty referrer; a 0 here lets OnLoad go on
                ' to the search-engine check.
                Return (result)
            End If
        End Function

        ''' <summary>
        ''' Maps the referrer host to a search engine, adds one to that engine's landing count, and
        ''' hands the referrer to the matching keyword extractor. It returns the text nothing when
        ''' there is no usable referrer, and otherwise the lowercased host that the regex pulled
        ''' out, which is empty when the regex finds none, whether or not a case matched.
        ''' </summary>
        Private Function Detector_SearchEngine() As String
            Dim ctx As System.Web.HttpContext = System.Web.HttpContext.Current

            ' The value -- is only a starting value; every path that reaches the end has
            ' overwritten it with the regex result.
            Dim SearchEngine As String = "--"
            Dim m_Referrer_Url As String = ""
            Dim m_Referrer_Url_Stripped As String = Nothing
            Dim m_Referrer_Url_Stripped_Decoded As String = Nothing
            Dim m_Url_Set As Boolean = False

            ' The records folders are checked before any case writes a count or keywords, and
            ' before a direct visit's bounce-rate page view is written.
            Dim record_Capture_Class As New HKB_Capture_Class
            ' Sets the default Records, Report, Records, and System Folders
            record_Capture_Class.Check_For_FilesAndFolders()

            ' Get the page that is being viewed.
            Try
                ' UrlReferrer is Nothing for requests without a Referer header, so reading
                ' AbsoluteUri throws and the Catch turns that into the nothing result. The folder
                ' check above has already run by then.
                If Page.Request.UrlReferrer.AbsoluteUri Is Nothing Then
                    Return "nothing"
                End If
            Catch ex As Exception
                Return "nothing"
            End Try

            Try
                If (Not Page.Request.UrlReferrer.AbsoluteUri Is Nothing) Then
                    ' The referrer is lowercased here, so the host matched below compares against
                    ' lowercase Case labels.
                    m_Referrer_Url = Page.Request.UrlReferrer.AbsoluteUri.ToLower
                    m_Url_Set = True
                End If
            Catch ex As Exception
                m_Url_Set = False
                Return "nothing"
            End Try

            If m_Url_Set = False Then
                Return "nothing"
            End If

            ' Both variables hold the full lowercased referrer, the second one URL-decoded; the
            ' decoded form is what each extractor receives as the referrer text.
            m_Referrer_Url_Stripped = Page.Request.UrlReferrer.AbsoluteUri.ToLower
            m_Referrer_Url_Stripped_Decoded = ctx.Server.UrlDecode(m_Referrer_Url_Stripped)


            Dim csm As ClientScriptManager = Page.ClientScript
            Dim uri As String = ""
            Dim QueryString As String = ""
            Dim My_CaptureBadge, My_CaptureBackground, Caption_Text, Caption_Color_Text, UrlReferer As String
            Dim ice5CyneVik, obvazo As String
            Caption_Text = Nothing
            Caption_Color_Text = Nothing
            obvazo = Nothing
            ice5CyneVik = Nothing
            My_CaptureBadge = Nothing
            My_CaptureBackground = Nothing
            UrlReferer = Nothing

            ' uri is rebuilt exactly as in OnLoad: the http scheme, server name, path and, when
            ' not empty, the query.
            If Not (ctx.Request.ServerVariables("SERVER_NAME") Is Nothing) Then
                uri = "http://" + ctx.Request.ServerVariables("SERVER_NAME")
                If Not (ctx.Request.ServerVariables("URL") Is Nothing) Then
                    uri = uri & ctx.Request.ServerVariables("URL")
                    If (Not ctx.Request.QueryString Is Nothing) Then
                        QueryString = ctx.Request.QueryString.ToString
                        If QueryString <> "" Then
                            uri = uri & "?" & QueryString
                        End If
                    End If
                End If
            End If

            ' UserHostAddress is the client's address; it is passed to each extractor as the last
            ' argument.
            Dim Current_Referer As String = System.Web.HttpContext.Current.Request.UserHostAddress

            ' The lowercased referrer is URL-decoded before the regex runs, so escaped characters
            ' in the query reach the extractors as plain text.
            m_Referrer_Url = System.Web.HttpContext.Current.Server.UrlDecode(m_Referrer_Url)

            Dim Pattern As String = "(?<Protocol>\w+):\/\/(?<Domain>[\w.]+\/?)\S*(?x)/"

            Dim Result As Match = Regex.Match(m_Referrer_Url, Pattern)
            Dim HttpProtocol As String = Result.Groups("Protocol").ToString.ToLower
            SearchEngine = Result.Groups("Domain").ToString.ToLower.Replace("/", "")
            Dim SearchParameters As String = Regex.Replace(m_Referrer_Url, Pattern, "")

            ' file is the landing-count XML under App_Data and root is a text file under the logs
            ' folder; both go to every count update below, together with the bucket name.
            Dim file As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
            Dim root As String = ctx.Server.MapPath("~/cyneVik/HKB/logs/hkb_Capture_Class.txt")
            ' Each case counts the visit under a bucket name that can differ from the host, so
            ' several portal and niche hosts count as google.com and Earthlink counts as
            ' exalead.com. It then calls an extractor with the query text after the host, the
            ' host, the page address, the decoded referrer and the client address. A host with no
            ' matching case is neither counted nor extracted.
            Select Case SearchEngine

                ' Referrals from att.net are counted and parsed as Yahoo.
                Case "www.att.net", "att.net"
                    ' Yahoo Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yahoo.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Yahoo(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "www.alexa.com"
                    ' Alexa Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "alexa.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Alexa(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' AOL's regional hosts, including a few under other subdomains, share one bucket
                ' and one extractor.
                Case "search.aol.com", "search.aol.ae", "search.aol.com.ag", "search.aol.com.ar", "search.aol.com.at", "search.aol.com.au", _
                    "search.aol.ba", "search.aol.com.bd", "search.aol.be", "search.aol.com.bg", "search.aol.com.br", "search.aol.ca", _
                    "search.aol.cl", "search.aol.cn", "search.aol.ch", "search.aol.cr", "search.aol.cz", "suche.aol.de", "search.hp.my.aol.dk", _
                    "search.aol.com.ec", "search.aol.com.eg", "busqueda.aol.es", "search.aol.fi", "search.aol.fr", "search.aol.gr", "search.aol.hr", _
                    "search.aol.co.id", "search.aol.ie", "search.aol.it", "search.aol.co.il", "search.aol.co.in", "search.aol.jp", "search.aol.co.jp", _
                    "search.aol.co.kr", "search.aol.com.kw", "search.aol.com.lb", "search.aol.lv", "search.aol.co.ma", "search.aol.com.mx", "search.aol.nl", _
                    "search.aol.no", "search.aol.co.nz", "search.aol.com.pe", "search.aol.com.ph", "search.aol.com.pk", "search.aol.com.pl", "search.aol.com.pr", _
                    "search.aol.com.pt", "search.aol.ro", "search.aol.com.qa", "search.aol.ru", "search.aol.com.sa", "search.aol.se", "search.aol.com.sg", _
                    "search.aol.co.th", "search.aol.com.tr", "search.aol.com.tw", "search.aol.com.ua", "search.aol.co.uk", "search.aol.co.uz", "search.aol.co.ve", _
                    "search.aol.com.vn", "search.aol.co.za"
                    ' Aol Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "aol.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Aol(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "www.ask.com", "ae.ask.com", "ag.ask.com", "ar.ask.com", "at.ask.com", "au.ask.com", "ba.ask.com", _
                    "bd.ask.com", "be.ask.com", "bg.ask.com", "br.ask.com", "ca.ask.com", "cl.ask.com", "cn.ask.com", _
                    "ch.ask.com", "cr.ask.com", "cz.ask.com", "de.ask.com", "dk.ask.com", "ec.ask.com", "eg.ask.com", _
                    "es.ask.com", "fi.ask.com", "fr.ask.com", "gr.ask.com", "hr.ask.com", "id.ask.com", "ie.ask.com", _
                    "it.ask.com", "il.ask.com", "in.ask.com", "jp.ask.com", "kr.ask.com", "kw.ask.com", "lb.ask.com", _
                    "lv.ask.com", "ma.ask.com", "mx.ask.com", "nl.ask.com", "no.ask.com", "no.ask.com", "nz.ask.com", _
                    "pe.ask.com", "ph.ask.com", "pk.ask.com", "pl.ask.com", "pr.ask.com", "pt.ask.com", "ro.ask.com", _
                    "ru.ask.com", "sa.ask.com", "se.ask.com", "sg.ask.com", "th.ask.com", "tr.ask.com", "tw.ask.com", _
                    "ua.ask.com", "ub.ask.com", "uk.ask.com", "uz.ask.com", "ve.ask.com", "vn.ask.com", "za.ask.com"
                    ' Ask Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "ask.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Ask(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "www.baidu.com", "www.baidu.jp"
                    ' Baidu Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "baidu.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Baidu(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Microsoft Bing.com section
                Case "www.bing.com", "ae.bing.com", "ag.bing.com", "ar.bing.com", "at.bing.com", "au.bing.com", "ba.bing.com", _
                    "bd.bing.com", "be.bing.com", "bg.bing.com", "br.bing.com", "ca.bing.com", "cl.bing.com", "cn.bing.com", _
                    "ch.bing.com", "cr.bing.com", "cz.bing.com", "de.bing.com", "dk.bing.com", "ec.bing.com", "eg.bing.com", _
                    "es.bing.com", "fi.bing.com", "fr.bing.com", "gr.bing.com", "hr.bing.com", "id.bing.com", "ie.bing.com", _
                    "it.bing.com", "il.bing.com", "in.bing.com", "jp.bing.com", "kr.bing.com", "kw.bing.com", "lb.bing.com", _
                    "lv.bing.com", "ma.bing.com", "mx.bing.com", "nl.bing.com", "no.bing.com", "no.bing.com", "nz.bing.com", _
                    "pe.bing.com", "ph.bing.com", "pk.bing.com", "pl.bing.com", "pr.bing.com", "pt.bing.com", "ro.bing.com", _
                    "ru.bing.com", "sa.bing.com", "se.bing.com", "sg.bing.com", "th.bing.com", "tr.bing.com", "tw.bing.com", _
                    "ua.bing.com", "ub.bing.com", "uk.bing.com", "uz.bing.com", "ve.bing.com", "vn.bing.com", "za.bing.com"
                    ' Bing.com Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' All listed Bing hosts count as bing.com and use the Bing extractor.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "bing.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Bing(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Comcast.net uses google.com for searches
                Case "comcast.net", "search.comcast.net", "www.comcast.net"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    ' Keywords from these portal hosts go through the Google extractor, and the
                    ' visit counts as google.com.
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Cuil Section
                Case "www.cuil.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "cuil.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Cuil(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)


                ' Earthlink Section - counted as Exalead.com
                Case "search.earthlink.net", "search.earthlink.ru"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "exalead.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    ' Earthlink is counted as exalead.com, but its keywords go through the Google
                    ' extractor.
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Excite Section
                Case "msxml.excite.com", "www.excite.com", "excite.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "excite.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    ' US Excite hosts use one extractor and the national ones use another, though
                    ' both count as excite.com.
                    record_Capture_Class.ExtractKeyWords_Excite_US(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)
                Case "search.excite.de", "search.excite.es", "search.excite.fr", "search.excite.it", "seach.excite.lu", _
                    "search.excite.nl", "search.excite.co.uk"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "excite.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Excite_Int(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Google Maps Section
                Case "maps.google.com", "maps.google.ae", "maps.google.com.ag", "maps.google.com.ar", "maps.google.com.at", _
                    "maps.google.com.au", "maps.google.ba", "maps.google.com.bd", "maps.google.be", "maps.google.com.br", _
                    "maps.google.ca", "maps.google.cl", "maps.google.cn", "maps.google.cz", "maps.google.de", "maps.google.cr", _
                    "maps.google.dk", "maps.google.com.ec", "maps.google.com.eg", "images.google.es", "maps.google.fi", _
                    "maps.google.fr", "maps.google.gr", "maps.google.co.id", "maps.google.ie", "maps.google.it", _
                    "maps.google.co.il", "maps.google.co.in", "maps.google.jp", "maps.google.co.jp", "maps.google.co.kr", _
                    "maps.google.com.kw", "maps.google.com.lb", "maps.google.co.ma", "maps.google.com.mx", "maps.google.nl", _
                     "maps.google.no", "maps.google.co.nz", "maps.google.com.pe", "maps.google.com.ph", _
                    "maps.google.com.pk", "maps.google.com.pl", "maps.google.com.pr", "maps.google.com.pt", "maps.google.ro", _
                    "maps.google.ru", "maps.google.com.sa", "maps.google.se", "maps.google.co.th", "maps.google.com.tr", _
                    "maps.google.com.ua", "maps.google.co.uk", "maps.google.co.uz", "maps.google.co.ve", "maps.google.com.vn", _
                    "maps.google.co.za"
                    ' Google maps, images, video and web hosts are separate cases, but all count
                    ' as google.com and use the same extractor.
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")

                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page

                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "images.google.com", "images.google.ae", "images.google.com.ag", "images.google.com.ar", "images.google.com.at", _
                    "images.google.com.au", "images.google.ba", "images.google.com.bd", "images.google.be", "images.google.com.bg", _
                    "images.google.com.br", "images.google.ca", "images.google.cl", "images.google.cn", "images.google.ch", "images.google.cr", _
                    "images.google.cz", "images.google.de", "images.google.dk", "images.google.com.ec", "images.google.com.eg", _
                    "images.google.es", "images.google.fi", "images.google.fr", "images.google.gr", "images.google.hr", _
                    "images.google.co.id", "images.google.ie", "images.google.it", "images.google.co.il", "images.google.co.in", _
                    "images.google.jp", "images.google.co.jp", "images.google.co.kr", "images.google.com.kw", "images.google.com.lb", _
                    "images.google.com.lv", "images.google.co.ma", "images.google.com.mx", "images.google.nl", "images.google.no", _
                     "images.google.co.nz", "images.google.com.pe", "images.google.com.ph", _
                    "images.google.com.pk", "images.google.com.pl", "images.google.com.pr", "images.google.com.pt", "images.google.com.qa", _
                    "images.google.ro", "images.google.ru", "images.google.com.sa", "images.google.se", "images.google.com.sg", _
                    "images.google.co.th", "images.google.com.tr", "images.google.com.tw", "images.google.com.ua", "images.google.co.uk", _
                    "images.google.co.uz", "images.google.co.ve", "images.google.com.vn", "images.google.co.za"
                    ' Google Image Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")

                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page

                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "www.google.com", "www.google.ae", "www.google.com.ag", "www.google.com.ar", "www.google.com.at", _
                    "www.google.com.au", "www.google.ba", "www.google.com.bd", "www.google.be", "www.google.com.bg", _
                    "www.google.com.br", "www.google.ca", "www.google.cl", "www.google.cn", "www.google.ch", "www.google.cr", _
                    "www.google.cz", "www.google.de", "www.google.dk", "www.google.com.ec", "www.google.com.eg", "www.google.es", _
                    "www.google.fi", "www.google.fr", "www.google.gr", "www.google.hr", _
                    "www.google.co.id", "www.google.ie", "www.google.it", "www.google.co.il", "www.google.co.in", _
                    "www.google.jp", "www.google.co.jp", "www.google.co.kr", "www.google.com.kw", "www.google.com.lb", _
                    "www.google.lv", "www.google.co.ma", "www.google.com.mx", "www.google.nl", "www.google.no", _
                    "www.google.co.nz", "www.google.com.pe", "www.google.com.ph", _
                    "www.google.com.pk", "www.google.com.pl", "www.google.com.pr", "www.google.com.pt", "www.google.ro", _
                    "www.google.com.qa", "www.google.ru", "www.google.com.sa", "www.google.se", "www.google.com.sg", _
                    "www.google.co.th", "www.google.com.tr", "www.google.com.tw", "www.google.com.ua", "www.google.co.uk", _
                    "www.google.co.uz", "www.google.co.ve", "www.google.com.vn", "www.google.co.za"
                    ' Google.com or ranked Google Sections
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")

                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page

                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "video.google.com", "video.google.ae", "video.google.com.ag", "video.google.com.ar", "video.google.com.at", _
                    "video.google.com.au", "video.google.ba", "video.google.com.bd", "video.google.be", "video.google.com.bg", _
                    "video.google.com.br", "video.google.ca", "video.google.cl", "video.google.cn", "video.google.ch", "video.google.cr", _
                    "video.google.cz", "video.google.de", "video.google.dk", "video.google.com.ec", "video.google.com.eg", "video.google.es", _
                    "video.google.fi", "video.google.fr", "video.google.gr", "video.google.hr", _
                    "video.google.co.id", "video.google.ie", "video.google.it", "video.google.co.il", "video.google.co.in", _
                    "video.google.jp", "video.google.co.jp", "video.google.co.kr", "video.google.com.kw", "video.google.com.lb", _
                    "video.google.lv", "video.google.co.ma", "video.google.com.mx", "video.google.nl", "video.google.no", _
                    "video.google.co.nz", "video.google.com.pe", "video.google.com.ph", _
                    "video.google.com.pk", "video.google.com.pl", "video.google.com.pr", "video.google.com.pt", "video.google.ro", _
                    "video.google.com.qa", "video.google.ru", "video.google.com.sa", "video.google.se", "video.google.com.sg", _
                    "video.google.co.th", "video.google.com.tr", "video.google.com.tw", "video.google.com.ua", "video.google.co.uk", _
                    "video.google.co.uz", "video.google.co.ve", "video.google.com.vn", "video.google.co.za"
                    ' Google Video Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")

                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page

                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Roadrunner Section
                Case "search.rr.com", "www.rr.com", "rr.com"
                    ' Roadrunner.com uses Google.com for searches
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")

                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page

                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Sogou Section
                Case "www.sogou.com", "sogou.jp"
                    ' sogou.com Section
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "sogou.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Sogou(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Verizon Section
                Case "search.verizon.net", "www.verizon.net", "verizon.net"
                    ' Verizon.com uses Google.com
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Voila Section
                Case "www.voila.fr", "search.ke.voila.fr"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "voila.fr")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Voila(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Yandex Section
                Case "yandex.com", "www.yandex.com", "www.yandex.cn", "www.yandex.in", "yandex.ru", "www.yandex.co.uk"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yandex.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Yandex(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Yahoo.com Section - IMAGES
                Case "images.search.yahoo.com", "ar.images.search.yahoo.com", "au.images.search.yahoo.com", "br.images.search.yahoo.com", _
                    "ca.images.search.yahoo.com", "cn.images.search.yahoo.com", "de.images.search.yahoo.com", _
                    "dk.images.search.yahoo.com", "es.images.search.yahoo.com", "fr.images.search.yahoo.com", _
                    "hk.images.search.yahoo.com", "image-search.yahoo.co.jp", "kr.images.search.yahoo.com", _
                    "in.images.search.yahoo.com", "it.images.search.yahoo.com", "mx.images.search.yahoo.com", "no.images.search.yahoo.com", _
                    "nz.images.search.yahoo.com", "ru.images.search.yahoo.com", "se.images.search.yahoo.com", "uk.images.search.yahoo.com", _
                    "vn.images.search.yahoo.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yahoo.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    ' Yahoo image, web, local and group hosts all count as yahoo.com and use the
                    ' Yahoo extractor.
                    record_Capture_Class.ExtractKeyWords_Yahoo(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "yahoo.com", "www.yahoo.com", "search.yahoo.com", "ar.search.yahoo.com", "au.search.yahoo.com", "br.search.yahoo.com", _
                    "ca.search.yahoo.com", "cn.search.yahoo.com", "de.search.yahoo.com", _
                    "dk.search.yahoo.com", "es.search.yahoo.com", "fr.search.yahoo.com", _
                    "hk.search.yahoo.com", "yahoo.co.jp", "kr.search.yahoo.com", _
                    "in.search.yahoo.com", "it.search.yahoo.com", "mx.search.yahoo.com", "no.search.yahoo.com", _
                    "nz.search.yahoo.com", "ru.search.yahoo.com", "se.search.yahoo.com", "uk.search.yahoo.com", _
                    "vn.search.yahoo.com"
                    ' Yahoo.com Section - Search
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yahoo.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Yahoo(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "local.yahoo.com", "groups.yahoo.com"
                    ' Yahoo.com Section - Local and Groups
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yahoo.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Yahoo(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "yellowpages.superpages.com", "www.superpages.com"

                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' Superpages and Yellowpages each get their own bucket and extractor.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "superpages.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_SuperPages(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "www.yellowpages.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "yellowpages.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_YellowPages(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Other SearchEngine Section
                Case "netcraft.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' netcraft.com and whois.net referrals go to the other.com bucket with the
                    ' generic extractor.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Other(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                Case "whois.net", "www.whois.net"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Other(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Other not Search Engine Section
                Case "1.xg4Ken.com", "2.xg4Ken.com", "3.xg4Ken.com", "4.xg4Ken.com", "5.xg4Ken.com", "6.xg4Ken.com", "7.xg4Ken.com", _
                    "8.xg4Ken.com", "9.xg4Ken.com", "10.xg4Ken.com", "11.xg4Ken.com", "12.xg4Ken.com", "13.xg4Ken.com", "14.xg4Ken.com", _
                    "forums.asp.net", "companyweb", "ui.constantcontact.com", "email.secureserver.net"
                    ' nothing to record

                Case "search.about.com", "www.about.com"
                    ' The hosts in the empty case just above are matched but neither counted nor
                    ' extracted. About.com counts as google.com but has its own extractor.
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_About(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    '-------- Commercial Sites
                    ' assign others to rank others
                Case "www.freshdeals.com"
                ' nothing to record

                Case "www.smarter.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Smarter(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    '-------- Niche Search Engines
                    ' Catholic Search Section - send to google.com
                Case "www.thecatholicsearch.com", "thecatholicsearch.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' These niche search hosts count as google.com and use the Google extractor.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    ' Cathoogle.com Section - send to google.com
                Case "www.cathoogle.com", "cathoogle.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    ' Musgle Section - send to google.com
                Case "www.musgle.com", "musgle.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    ' Islamic Search Section - Send to google.com
                Case "www.theislamicsearch.com", "theislamicsearch.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "google.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_Google(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' Google DoubleClick Section
                Case "googleads.g.doubleclick.net"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' DoubleClick has its own bucket here, and its host matches the one the
                    ' pay-per-click check assigns to /pagead/ads markers.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "doubleclick.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_DoubleClick(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    ' MapQuest Section (not a searchEngine)
                Case "www.mapquest.com", "mapquest.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    ' MapQuest, MyWebSearch, DomainTools and the LA Times yellow pages count as
                    ' other.com, each with its own extractor.
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_MapQuest(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' MyWebSearch Section (not a searchEngine)
                Case "search.mywebsearch.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_MyWebSearch(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                ' DomainTools Section (not a searchEngine)
                Case "whois.domaintools.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_DomainTools(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

                    '-------- Missed URLs
                Case "yellowpages.latimes.com"
                    Dim record_updateSearchEngineLandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc()
                    record_updateSearchEngineLandingCount_Proc.update_SearchEngine_Landing_Count(file, root, "other.com")
                    ''Record landing page data and count
                    ''Record the Keywords used to land on the page
                    m_Url_Set = True
                    record_Capture_Class.ExtractKeyWords_LATimes(SearchParameters, SearchEngine, uri, m_Referrer_Url_Stripped_Decoded, Current_Referer)

            End Select
            record_Capture_Class = Nothing
            ' The host is returned even when no case matched, so OnLoad still writes browser and
            ' bounce records for unknown referrers.
            Return (SearchEngine)
        End Function


        ''' <summary>
        ''' Points each engine image at its picture under the HKB images folder; the tilde paths are
        ''' app-relative and are resolved by the Image control when it renders.
        ''' </summary>
        Private Sub LoadUpBarGraphs()
            imgGoogle.ImageUrl = "~/cyneVik/HKB/images/Google.com.jpg"
            imgYahoo.ImageUrl = "~/cyneVik/HKB/images/Yahoo.com.jpg"
            imgAsk.ImageUrl = "~/cyneVik/HKB/images/Ask.com.jpg"
            imgAol.ImageUrl = "~/cyneVik/HKB/images/Aol.com.jpg"
            imgExcite.ImageUrl = "~/cyneVik/HKB/images/Excite.com.jpg"
            imgBing.ImageUrl = "~/cyneVik/HKB/images/Bing.com.jpg"
            imgAlexa.ImageUrl = "~/cyneVik/HKB/images/Alexa.com.jpg"
            imgExalead.ImageUrl = "~/cyneVik/HKB/images/Exalead.com.jpg"
            imgBaidu.ImageUrl = "~/cyneVik/HKB/images/Baidu.com.jpg"
            imgVoila_JP.ImageUrl = "~/cyneVik/HKB/images/voila.fr.jpg"
            imgSogou.ImageUrl = "~/cyneVik/HKB/images/Sogou.com.jpg"
            imgCuil.ImageUrl = "~/cyneVik/HKB/images/Cuil.com.jpg"
            imgYandex.ImageUrl = "~/cyneVik/HKB/images/Yandex.com.jpg"
            imgOther.ImageUrl = "~/cyneVik/HKB/images/Other.com.jpg"
        End Sub

        ''' <summary>
        ''' Appends an entry to the control's error log text file; StreamWriter with append set to
        ''' True creates the file when missing and otherwise writes at its end.
        ''' </summary>
        Private Sub Record_HKB_CaptureControl_Errors(ByVal ErrorMessage As String, ByVal StackTrace As String)
            ' Writes the error message and stack trace to the control's error log

            Try
                Dim rootfolder As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_Capture_Control_Errors.txt")

                ' Define variables
                Dim current_date As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
                ' Both values pass through formatted strings, so the date carries a midnight time
                ' and the time carries the default date. VB's Date-to-string conversion drops
                ' those zero parts, so the entry starts with the date, a dash, then the time, each
                ' in the server culture.
                Dim current_time As Date = CDate(DateTime.Now.ToString("HH:mm:ss"))

                ' Make sure record is created
                Dim sw As New StreamWriter(rootfolder, True)
                ' The message and the bracketed stack trace are separated by CR LF, so each entry
                ' spans at least two lines.
                sw.WriteLine(current_date & " - " & current_time & ": " & ErrorMessage & ControlChars.CrLf & "[" & StackTrace & "]")
                sw.Flush()
                ' Close releases the file handle so the next entry can open the file again.
                sw.Close()

                sw = Nothing
            Catch ex As Exception
                Record_HKB_CaptureControl_Errors(ex.Message.ToString, ex.StackTrace.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Handler with the XmlSerializer UnknownNode signature; its body is empty, so any
        ''' serializer it is attached to ignores unknown nodes.
        ''' </summary>
        Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        End Sub

        Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            ' The attribute is read into a local and then discarded, so no unknown attribute is
            ' acted on.
            Dim attr As System.Xml.XmlAttribute = e.Attr
        End Sub

#End Region

#Region "Properties - General"

        <Bindable(True), Category("Appearance"), DefaultValue(""), Localizable(True), Description("This property does nothing, ignore it")> _
        Property Text() As String
            Get
                ' Stored in ViewState, so a value set in code is kept across postbacks; when
                ' unset, the getter returns an empty string rather than Nothing.
                Dim s As String = CStr(ViewState("Text"))
                If s Is Nothing Then
                    Return String.Empty
                Else
                    Return CStr(s)
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Text") = Value
            End Set
        End Property

        <Bindable(True), Category("Appearance"), DefaultValue(""), Localizable(True), Description("Set the Css Style of the text")> _
        Property CssStyle_Text() As String
            Get
                ' Same ViewState pattern: an unset or Nothing value reads back as an empty string.
                Dim s As String = CStr(ViewState("CssStyle_Text"))
                If s Is Nothing Then
                    Return String.Empty
                Else
                    Return s
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_Text") = Value
            End Set
        End Property

        <Bindable(True), Category("HKB Capture Control Properties"), DefaultValue(""), Localizable(True), Description("Set the Background Color of the control")> _
        Property Background_Color() As String
            Get
                ' Same ViewState pattern, keyed Background_Color; the bar's visible background
                ' comes from the theme image chosen in OnInit.
                Dim s As String = CStr(ViewState("Background_Color"))
                If s Is Nothing Then
                    Return String.Empty
                Else
                    Return CStr(s)
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Background_Color") = Value
            End Set
        End Property

        <Bindable(True), Category("HKB Capture Control Properties"), DefaultValue("Select the color of the text in the control"), Localizable(True), Description("This property does nothing")> _
        Property Css_TextColor() As String
            Get
                ' Same ViewState pattern, keyed Css_TextColor; unset reads as an empty string.
                Dim s As String = CStr(ViewState("Css_TextColor"))
                If s Is Nothing Then
                    Return String.Empty
                Else
                    Return CStr(s)
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Css_TextColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' Values 0 to 3; each one picks a badge and background image pair in OnInit and
        ''' RenderDesignMode. White is 0, so it is what an unset Page_Theme reads as.
        ''' </summary>
        Enum _Page_Theme
            White
            Black
            Silver
            Gold
        End Enum

        <Bindable(True), Category("HKB Capture Control Properties"), DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Page_Theme() As _Page_Theme
            Get
                ' CInt of a missing ViewState entry, which is Nothing, gives 0, so an unset theme
                ' reads as White; a stored enum value converts back through its integer.
                Return CType(CInt(ViewState("Page_Theme")), _Page_Theme)
            End Get
            Set(ByVal value As _Page_Theme)
                Me.ViewState("Page_Theme") = value
            End Set
        End Property

        ''' <summary>
        ''' none is 0, so an unset Powered_By adds no sponsor link.
        ''' </summary>
        Enum _PoweredBy
            none
            cyneVik
            obvazo
        End Enum

        <Bindable(True), Category("HKB Capture Control Properties"), DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Powered_By() As _PoweredBy
            Get
                ' Same ViewState-to-enum conversion as Page_Theme, so a missing entry yields none.
                Return CType(CInt(ViewState("Powered_By")), _PoweredBy)
            End Get
            Set(ByVal value As _PoweredBy)
                Me.ViewState("Powered_By") = value
            End Set
        End Property

        <Bindable(True), Category("HKB Operation Mode"), DefaultValue(False), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property HKB_ShowCaptureProgram() As Boolean
            Get
                ' Convert.ToBoolean of a missing entry gives False, so the bar stays hidden until
                ' this property is set to True.
                Dim b As Boolean = Convert.ToBoolean(ViewState("HKB_ShowCaptureProgram"))
                If b = False Then
                    Return False
                End If
                Return True
            End Get
            Set(ByVal Value As Boolean)
                ViewState("HKB_ShowCaptureProgram") = Value
            End Set
        End Property

        <Bindable(True), Category("HKB Operation Mode"), DefaultValue(False), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property ZIndex_Value() As String
            Get
                ' OnInit and RenderDesignMode copy this into the container's z-index style; when
                ' unset it is an empty string there.
                Dim s As String = CStr(ViewState("ZIndex_Value"))
                If s Is Nothing Then
                    Return String.Empty
                Else
                    Return CStr(s)
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("ZIndex_Value") = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
