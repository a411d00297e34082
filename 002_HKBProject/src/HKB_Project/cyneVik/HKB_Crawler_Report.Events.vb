' Builds and drives a crawler-report dashboard control. On the first request, OnLoad checks the
' signed-in session flag, sets the robots.txt and sitemap.xml status lights, fills the two count
' labels, draws both graphs and shows the all-crawler report. On later postbacks, image-button
' handlers switch which report or file panel is visible and regenerate only that content. The file
' handlers also read robots.txt or sitemap.xml through HKB_Crawlers_Class into a literal.
' Appearance and modal-progress settings persist in ViewState with fallback values, and failures
' while reading the error file's creation time are appended to a text log.
#Region " Imports "
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel.Design

Imports System.ComponentModel
Imports System.Web
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.SqlClient
#End Region

Namespace HKB_Project.cyneVik

    Partial Public Class HKB_Crawler_Report
        Inherits System.Web.UI.WebControls.WebControl

#Region " New Variables for Autodrop"

#End Region

#Region " Code: Code Behind Functions "

        ''' <summary>
        ''' Builds a hidden help dialog from an outer panel holding a two-row table: a 46px banner
        ''' row over a 404px content row, which together fill the panel's 450px height. It only adds
        ''' controls to the tree and loads no data.
        ''' </summary>
        Private Sub module_Modal_Help()

            'Set references to this page
            Dim csm As ClientScriptManager = Page.ClientScript
            ' Web resource URLs are resolved against the assembly of Me.GetType, so a subclass
            ' from another assembly would look for the banner image in that assembly instead.
            Dim cstype As Type = Me.GetType

#Region " Build Control: HKB_Crawler_Help "
            Dim panel_HKB_Crawler_Help_Container As New Panel()

            With panel_HKB_Crawler_Help_Container
                ' Prefixing with the control's own ID keeps these IDs distinct when more than one
                ' instance of the control sits on the same page.
                .ID = Me.ID & "_panel_HKB_Crawler_Help_Container"
                .Style.Add(HtmlTextWriterStyle.Width, "500px")
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
                ' Display none only hides the panel by style, so its markup is still rendered and
                ' sent, unlike Visible = False, which would leave it out of the output entirely.
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add("border", "solid 2px rgb(80,80,80)")
            End With
            Controls.Add(panel_HKB_Crawler_Help_Container)

            Dim table_HKB_Crawler_Help_Container As New Table()
            With table_HKB_Crawler_Help_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            panel_HKB_Crawler_Help_Container.Controls.Add(table_HKB_Crawler_Help_Container)

            'Create Help Content
            Dim TableRow_ControlHelp As New TableRow()
            table_HKB_Crawler_Help_Container.Controls.Add(TableRow_ControlHelp)

            Dim TableCell_ControlImage As New TableCell()
            With TableCell_ControlImage
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                ' The banner is an embedded resource, and the name must match one the assembly
                ' exposes through a WebResource attribute or the URL returns nothing usable.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, csm.GetWebResourceUrl(cstype, "HKB_Project.HKB_Crawlers_Help_Banner.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            TableRow_ControlHelp.Controls.Add(TableCell_ControlImage)

            Dim TableRow_ControlHelp2 As New TableRow()
            table_HKB_Crawler_Help_Container.Controls.Add(TableRow_ControlHelp2)

            Dim TableCell_ControlIcon As New TableCell()
            With TableCell_ControlIcon
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                ' 404px plus the 46px banner row equals the 450px container height set above, so
                ' these three heights have to change together.
                .Style.Add(HtmlTextWriterStyle.Height, "404px")
                .VerticalAlign = VerticalAlign.Top
            End With
            TableRow_ControlHelp2.Controls.Add(TableCell_ControlIcon)

            Dim panel_HKB_Crawler_Help_Content As New Panel()
            With panel_HKB_Crawler_Help_Content
                .ID = Me.ID & "_panel_HKB_Crawler_Help_Content"
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "404px")
            End With
            ' The content panel is left empty here; its ID follows the same prefix rule as the
            ' container.
            TableCell_ControlIcon.Controls.Add(panel_HKB_Crawler_Help_Content)
#End Region
        End Sub

        ''' <summary>
        ''' Shows the crawler-count bar graph and hides the time-landed graph, then redraws the
        ''' count graph. Draw_CrawlerCount_BarGraphs_MultiSeries receives this control's ID and
        ''' returns the URL that the image control then loads.
        ''' </summary>
        Protected Sub ib_SE_Graph_CrawlerCount_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            ' Click events are raised only while processing a postback, so this test passes
            ' whenever the handler runs from its button.
            If Page.IsPostBack = True Then
                ''----- BarGraph for Crawler Counts -----
                'Make Control Visible
                panel_CrawlerStatistics_BarGraph.Visible = True
                panel_CrawlerStatistics_TimeLanded_Graph.Visible = False

                Dim Crawler_Graphs As New HKB_Crawler_Graph_CrawlerVisits()
                img_CrawlerCount_Graph_BarGraph_II.ImageUrl = Crawler_Graphs.Draw_CrawlerCount_BarGraphs_MultiSeries(Me.ID)
                Crawler_Graphs = Nothing
            End If

        End Sub
        ''' <summary>
        ''' Mirror of the count-graph handler: the two graph panels are toggled so only the
        ''' time-landed one shows, and only that graph is redrawn with this control's ID.
        ''' </summary>
        Protected Sub ib_SE_Graph_CrawlerTimeLanded_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                ''----- BarGraph for Crawler Times Landed -----
                'Make Control Visible
                panel_CrawlerStatistics_BarGraph.Visible = False
                panel_CrawlerStatistics_TimeLanded_Graph.Visible = True

                Dim Crawler_Graphs As New HKB_Crawler_Graph_TimeLanded()
                img_CrawlerCount_LandingTime_Graph_II.ImageUrl = Crawler_Graphs.Draw_Crawler_TimeLanded_MultiSeries(Me.ID)
                Crawler_Graphs = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Each crawler report handler follows one pattern: set the six report panels so only its
        ''' own shows, hide the robots.txt and sitemap.xml panels, then build the report for that
        ''' panel. Adding a report panel means adding a line to every one of these handlers, to
        ''' OnLoad and to both file handlers, or it will stay visible next to another report.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerStatistics_Ask_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = True
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_Ask_ByName()
            End If

        End Sub
        ''' <summary>
        ''' Same pattern as the Ask handler, with the Bing panel shown and the Bing report built.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerStatistics_Bing_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = True
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_Bing_ByName()
            End If

        End Sub

        ''' <summary>
        ''' Same pattern, with the Google panel shown and the Google report built.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerStatistics_Google_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = True
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_Google_ByName()
            End If

        End Sub
        ''' <summary>
        ''' Same pattern, with the Yahoo panel shown and the Yahoo report built.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerStatistics_Yahoo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = True
                panel_CrawlerReport_7DayReport.Visible = False

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_Yahoo_ByName()
            End If

        End Sub
        ''' <summary>
        ''' Shows the combined all-crawler report, which is also the view OnLoad selects on the
        ''' first request.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerStatistics_ALL_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = True
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_ALL_ByName()
            End If


        End Sub

        ''' <summary>
        ''' Shows the seven-day journal panel and builds it with generate_HKB_Report_7Day_Journel;
        ''' both file panels are hidden as in the report handlers.
        ''' </summary>
        Protected Sub ib_SE_Report_CrawlerJournel_7Day_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            If Page.IsPostBack = True Then
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = True

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False
                generate_HKB_Report_7Day_Journel()
            End If

        End Sub

        ''' <summary>
        ''' Hides every report panel, shows the robots.txt panel, then checks the file and sets the
        ''' status light and text. Unlike the report handlers, the panel's generate call runs before
        ''' the visibility switch, and the file is read through a fresh HKB_Crawlers_Class.
        ''' </summary>
        Protected Sub ib_SE_File_RobotTxt_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            'Set references to this page
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            If Page.IsPostBack = True Then
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                generate_HKB_File_RobotsTxt()

                panel_HKB_RobotsTxt.Visible = True
                panel_HKB_SitemapXml.Visible = False


                Dim crawlers_class As New HKB_Crawlers_Class()
                With crawlers_class

                    Dim returnBool As Boolean = False
                    ' Does_Robots_Exist decides both the light colour and whether Read_RobotsTxt
                    ' is called at all, so the read never runs when the check reports no file.
                    returnBool = .Does_Robots_Exist()
                    If returnBool = True Then
                        'READ FILE
                        img_Robots.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Green.png")

                        Dim HTML As String = Nothing
                        HTML = .Read_RobotsTxt()
                        ' Read_RobotsTxt's result is placed between the div tags as written, so it
                        ' must already be in the form meant to render inside the fixed 590px
                        ' block.
                        lit_RobotsTxt.Text = "<div style=""width: 590px; margin: 5px;"">" & HTML & "</div>"

                    Else
                        'DON'T READ FILE SINCE DOESN'T EXIST
                        img_Robots.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Red.png")
                        ' The missing-file message replaces whatever the literal held before, so a
                        ' stale file view from an earlier click does not remain.
                        lit_RobotsTxt.Text = "Robots.Txt does not exist. This file is required to help control crawler behavior from proper honest crawlers. Contact your webmaster to have this file created."

                    End If

                    'Stall before next execution
                    System.Threading.Thread.Sleep(1000)

                End With
                ' The one-second Thread.Sleep just above holds the request thread, adding a full
                ' second to the response time of every robots.txt click.
                crawlers_class = Nothing

            End If

        End Sub
        ''' <summary>
        ''' Sitemap counterpart of the robots.txt handler: it hides the report panels, generates and
        ''' shows the sitemap panel, then sets the light and text from Does_SiteMapXML_Exist and
        ''' Read_SitemapXml. Here the one-second sleep runs after the With block, still inside the
        ''' postback branch.
        ''' </summary>
        Protected Sub ib_SE_File_SitemapXml_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

            'Set references to this page
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            If Page.IsPostBack = True Then
                panel_CrawlerReport_ALL_ByName.Visible = False
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                generate_HKB_File_SitemapXml()

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = True
                Dim crawlers_class As HKB_Crawlers_Class

                Dim returnBool As Boolean = False

                crawlers_class = New HKB_Crawlers_Class()
                With crawlers_class
                    ' The existence check decides both the light and whether Read_SitemapXml is
                    ' called.
                    returnBool = .Does_SiteMapXML_Exist()

                    If returnBool = True Then
                        'READ FILE
                        img_Sitemap.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Green.png")

                        Dim HTML As String = Nothing
                        HTML = .Read_SitemapXml()
                        ' As with robots.txt, the returned text is inserted as markup inside a
                        ' 590px div.
                        lit_SitemapXml.Text = "<div style=""width: 590px; margin: 5px;"">" & HTML & "</div>"

                    Else
                        'DON'T READ FILE SINCE DOESN'T EXIST
                        img_Sitemap.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Red.png")
                        lit_SitemapXml.Text = "SiteMap.xml does not exist. Without a sitemap.xml file, search engines will not be able to fully index your site. Contact your webmaster to create a sitemap.xml file."

                    End If

                End With
                crawlers_class = Nothing

                'Stall before next execution
                System.Threading.Thread.Sleep(1000)

            End If

        End Sub

        ''' <summary>
        ''' Variant of module_Modal_Help that uses Crawlers in its IDs and a shorter 400px
        ''' container, made of a 46px banner plus 354px of content. Because the two builders use
        ''' different ID suffixes, calling both on one control would not produce duplicate IDs.
        ''' </summary>
        Private Sub module_HKB_Modal_Help()

            'Set references to this page
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

#Region " Build Control: HKB_Crawler_Help "
            Dim panel_HKB_Crawlers_Help_Container As New Panel()

            With panel_HKB_Crawlers_Help_Container
                .ID = Me.ID & "_panel_HKB_Crawlers_Help_Container"
                .Style.Add(HtmlTextWriterStyle.Width, "500px")
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add("border", "solid 2px rgb(80,80,80)")
            End With
            Controls.Add(panel_HKB_Crawlers_Help_Container)

            Dim table_HKB_Crawlers_Help_Container As New Table()
            With table_HKB_Crawlers_Help_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            panel_HKB_Crawlers_Help_Container.Controls.Add(table_HKB_Crawlers_Help_Container)

            'Create Help Content
            Dim TableRow_ControlHelp As New TableRow()
            table_HKB_Crawlers_Help_Container.Controls.Add(TableRow_ControlHelp)

            Dim TableCell_ControlImage As New TableCell()
            With TableCell_ControlImage
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, csm.GetWebResourceUrl(cstype, "HKB_Project.HKB_Crawlers_Help_Banner.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            TableRow_ControlHelp.Controls.Add(TableCell_ControlImage)

            Dim TableRow_ControlHelp2 As New TableRow()
            table_HKB_Crawlers_Help_Container.Controls.Add(TableRow_ControlHelp2)

            Dim TableCell_ControlIcon As New TableCell()
            With TableCell_ControlIcon
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                ' 354 plus the 46px banner gives the container's 400px.
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
                .VerticalAlign = VerticalAlign.Top
            End With
            TableRow_ControlHelp2.Controls.Add(TableCell_ControlIcon)

            Dim panel_HKB_Crawlers_Help_Content As New Panel()
            With panel_HKB_Crawlers_Help_Content
                .ID = Me.ID & "_panel_HKB_Crawlers_Help_Content"
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
            End With
            TableCell_ControlIcon.Controls.Add(panel_HKB_Crawlers_Help_Content)
#End Region

        End Sub

#End Region

#Region " Events: Load "

        ''' <summary>
        ''' Runs on every request. The login check comes first; the one-time setup under the
        ''' IsPostBack test then fills the counts, status lights, both graphs and the default
        ''' all-crawler report, and later requests leave changes to the click handlers above.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)

            ' Only signed in users may view the report, on postbacks as well
            If HttpContext.Current.Session("HKB_Login") Is Nothing OrElse HttpContext.Current.Session("HKB_Login") = False Then
                ' Response.Redirect called with only a URL ends the response, so none of the code
                ' below runs for a visitor who is not signed in.
                HttpContext.Current.Response.Redirect("HKB_Login.aspx")
            End If

            'Set references to this page
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            ' Everything below runs on the first request only; on postbacks these controls are
            ' changed only by the click handlers.
            If Page.IsPostBack = False Then
#Region " Establish Program Behavior "
                Dim FolderPath As String = Nothing

#Region "Ensure Logged In"
                ' The folder path comes from the session after the login check at the top of
                ' OnLoad has passed.
                FolderPath = HttpContext.Current.Session("HKB_Q1")
#End Region

#End Region

                Dim crawlers_class As New HKB_Crawlers_Class()
                Dim returnBool As Boolean = False
                ' CheckForFilesAndFolders runs before any report generation or file check that
                ' follows on this request.
                returnBool = crawlers_class.CheckForFilesAndFolders()
                crawlers_class = Nothing


                '------- Define Reporting Panels -------
                'Make Control Visible
                panel_CrawlerReport_ALL_ByName.Visible = True
                panel_CrawlerReport_Ask_ByName.Visible = False
                panel_CrawlerReport_Bing_ByName.Visible = False
                panel_CrawlerReport_Google_ByName.Visible = False
                panel_CrawlerReport_Yahoo_ByName.Visible = False
                panel_CrawlerReport_7DayReport.Visible = False

                generate_HKB_Report_ALL_ByName()

                panel_HKB_RobotsTxt.Visible = False
                panel_HKB_SitemapXml.Visible = False


                ' A second HKB_Crawlers_Class instance serves both existence checks and both
                ' counts below.
                crawlers_class = New HKB_Crawlers_Class()
                With crawlers_class
                    ' On first load only the lights are set; neither file is read until its button
                    ' is clicked.
                    returnBool = .Does_Robots_Exist()

                    If returnBool = True Then
                        'READ FILE
                        img_Robots.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Green.png")

                    Else
                        'DON'T READ FILE SINCE DOESN'T EXIST
                        img_Robots.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Red.png")

                    End If
                    returnBool = .Does_SiteMapXML_Exist()
                    If returnBool = True Then
                        'READ FILE
                        img_Sitemap.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Green.png")

                    Else
                        'DON'T READ FILE SINCE DOESN'T EXIST
                        img_Sitemap.ImageUrl = csm.GetWebResourceUrl(cstype, "HKB_Project.led_Red.png")

                    End If

#Region " Get Count of Total Crawler Visits to this page "
                    'Initialize value
                    Dim nPagesCrawled As Integer = 0
                    ' Called on the same instance that the With block targets, so both counts come
                    ' from one object.
                    nPagesCrawled = crawlers_class.Get_CrawlerCount()

                    ' The custom format drops the group separator below one thousand. For
                    ' example, 1234567 shows as "1,234,567", 950 as "950", and 0 as "0".
                    lbl_HKB_Landing_CrawlerVisits.Text = String.Format("{0:#,##0}", nPagesCrawled)

#End Region

#Region " Get Count of Total Crawler Page Hits on site "
                    'Initialize value
                    Dim nTotalPageHits As Integer = 0
                    nTotalPageHits = crawlers_class.Get_CrawlerPageVisits()
                    ' Same format as the visit count.
                    lbl_HKB_Landing_PagesCrawled.Text = String.Format("{0:#,##0}", nTotalPageHits)

#End Region
                    ' Clearing the variable does not release the With block's own reference, so
                    ' the With target stays usable until End With.
                    crawlers_class = Nothing
                End With

                '------- Build Main Graph Buttons -------
                '''' Crawler Visit Statistics
#Region " Draw BarGraph - Crawler Visit Count "
                'Make BarGraph Visible
                panel_CrawlerStatistics_BarGraph.Visible = True
                ' Both graph images are drawn on the first request even though only the bar-graph
                ' panel is shown, so the time-landed image already has a URL if its panel is made
                ' visible.
                panel_CrawlerStatistics_TimeLanded_Graph.Visible = False

                Dim Crawler_Graphs As New HKB_Crawler_Graph_CrawlerVisits()
                img_CrawlerCount_Graph_BarGraph_II.ImageUrl = Crawler_Graphs.Draw_CrawlerCount_BarGraphs_MultiSeries(Me.ID)
                Crawler_Graphs = Nothing

#End Region

#Region " Draw BarGraph - Crawler Time Landed "

                ' A separate graph object draws the time-landed series, with the same control ID
                ' passed in.
                Dim Crawler_Graphs2 As New HKB_Crawler_Graph_TimeLanded()
                img_CrawlerCount_LandingTime_Graph_II.ImageUrl = Crawler_Graphs2.Draw_Crawler_TimeLanded_MultiSeries(Me.ID)
                Crawler_Graphs2 = Nothing

#End Region

#Region " Add HKB_Tenant Name to Control to Allow to Roam and not HardCoding URLs "
                Dim TenantName As String = Nothing
                ' Url.Host is the host name alone, without scheme, port or path, and it is
                ' upper-cased for display, so the label follows whichever host the request came in
                ' on.
                TenantName = Me.Context.Request.Url.Host.ToUpper
                lbl_HKB_Crawler_DomainName.Text = TenantName

#End Region

            End If

        End Sub

#End Region

#Region " Functions: Errors "

        ''' <summary>
        ''' Returns the creation time of the XML error file under the logs folder, whose path is
        ''' resolved through Server.MapPath. If anything in the Try throws, the message and stack
        ''' trace go to Record_HKB_Dashboard_Errors and the function ends without a Return, so the
        ''' caller receives the default Date value.
        ''' </summary>
        Public Function Get_CrawlerRecord_CreationDate() As Date

            Dim context As HttpContext = HttpContext.Current

            Try

                Dim returnDateValue As Date = Nothing

                'Declare NoticeMessage Values, if any
                Dim ErrorPath As String = Nothing

                'Get the Error File on the physical drive. If an error occurs while gathering information...record this error. perhaps the file has not yet been created.
                ErrorPath = context.Server.MapPath("~/cyneVik/HKB/logs/HKB_Crawler_Control_Errors.xml")
                'The file path to be read by the application
                Dim Reader_Errors As New FileInfo(ErrorPath)
                returnDateValue = Reader_Errors.CreationTime

                Reader_Errors = Nothing
                Return returnDateValue

            Catch ee As Exception
                'An error occured with reading from the Crawler Journel
                Record_HKB_Dashboard_Errors(ee.Message.ToString(), ee.StackTrace.ToString())

            End Try

            ' Reached only on the exception path, since the Try block returns on success.
            context = Nothing

        End Function
        ''' <summary>
        ''' Matches the XmlSerializer UnknownNode event signature, and its body is empty, so
        ''' attaching it takes no action for unknown nodes.
        ''' </summary>
        Protected Sub serializer_UnknownNode(sender As Object, e As XmlNodeEventArgs)
        End Sub
        ''' <summary>
        ''' Matches the XmlSerializer UnknownAttribute event signature; it copies e.Attr into a
        ''' local and does nothing further with it.
        ''' </summary>
        Protected Sub serializer_UnknownAttribute(sender As Object, e As XmlAttributeEventArgs)

            Dim returnXmlAttribute As XmlAttribute = e.Attr
        End Sub
        ''' <summary>
        ''' Appends one entry per error to a text log under the logs folder: date, time and message,
        ''' then the stack trace in brackets on the next line. The StreamWriter is opened with
        ''' append set to True, so the file is created when missing and never truncated. Any failure
        ''' while writing is swallowed, so logging can never raise into a caller's Catch block.
        ''' </summary>
        Private Sub Record_HKB_Dashboard_Errors(ByVal ErrorMessage As String, ByVal StackTrace As String)
            Try

                Dim ErrorPath As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CrawlerControl_Errors.txt")

                'Record that Error has occured
                Dim dateValue As Date = Date.Now.ToString("yyyy-MM-dd")
                ' Both values are formatted to strings and converted back to Date under late
                ' binding, and the concatenation below turns them into text again in the current
                ' culture's format.
                Dim timeValue As Date = Date.Now.ToString("HH:mm:ss")

                Dim errorWriter As New StreamWriter(ErrorPath, True)
                errorWriter.WriteLine(dateValue & " - " & timeValue & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
                errorWriter.Flush()
                errorWriter.Close()
                errorWriter = Nothing

            Catch ex As Exception
                'The error log itself could not be written; nothing more can be recorded

            End Try
        End Sub

#End Region

#Region " Globalization "

#Region " Property: Localization Enumeration "
        ''' <summary>
        ''' Stored in ViewState as the enum. When nothing has been set, the lookup returns Nothing,
        ''' which converts to 0, so the getter yields English and matches the DefaultValue
        ''' attribute.
        ''' </summary>
        <Bindable(True), Category("Program Localization"), DefaultValue("English"), RefreshProperties(RefreshProperties.Repaint), Localizable(True)> _
        Public Property Localization() As _Localization
            Get
                Dim returnEnumeration As _Localization = ViewState("Localization")
                Return returnEnumeration
            End Get
            Set(ByVal Value As _Localization)
                ViewState("Localization") = Value
            End Set
        End Property
        ''' <summary>
        ''' Members take 0, 1 and 2 in declaration order, so English must stay first for the unset
        ''' default above to hold.
        ''' </summary>
        Public Enum _Localization As Integer
            English
            Française
            Español
        End Enum
#End Region

#End Region

#Region " Styles "

#Region " Property: _Text "

        ''' <summary>
        ''' The getter returns an empty string instead of Nothing when the key has never been set;
        ''' the style and colour properties below follow the same rule, each under its own ViewState
        ''' key.
        ''' </summary>
        <Bindable(True), Category("Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("This property does nothing")> _
        Property Text() As String
            Get
                Dim returnText As String = ViewState("Text")
                If returnText Is Nothing Then Return String.Empty
                Return returnText

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("Text") = Value

            End Set
        End Property

#End Region

#Region " Property: CSS Style "
        ''' <summary>
        ''' Holds a CSS value for regular text; being in ViewState, it survives postbacks for this
        ''' control instance.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("CssStyle for regular text")> _
        Property CssStyle_Text() As String
            Get
                Dim returnCssString As String = ViewState("CssStyle_Text")
                If returnCssString Is Nothing Then Return String.Empty
                Return returnCssString

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("CssStyle_Text") = Value

            End Set
        End Property

        ''' <summary>
        ''' Holds a CSS value for small text, stored and returned the same way.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("CssStyle for small text")> _
        Property CssStyle_MiniText() As String
            Get
                Dim returnCssString As String = ViewState("CssStyle_MiniText")
                If returnCssString Is Nothing Then Return String.Empty
                Return returnCssString

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("CssStyle_MiniText") = Value

            End Set
        End Property

        ''' <summary>
        ''' Holds a CSS value for emphasised labels, stored and returned the same way.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("CssStyle for labels with emphasis")> _
        Property CssStyle_LabelText() As String
            Get
                Dim returnCssString As String = ViewState("CssStyle_LabelText")
                If returnCssString Is Nothing Then Return String.Empty
                Return returnCssString

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("CssStyle_LabelText") = Value

            End Set
        End Property

#End Region

#Region " Property: Color "

        ''' <summary>
        ''' Colours are kept as free-form strings, and nothing checks that a value is a valid
        ''' colour.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("Font color for regular text")> _
        Property Text_FontColor() As String
            Get
                Dim returnText As String = ViewState("Text_FontColor")
                If returnText Is Nothing Then Return String.Empty
                Return returnText

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("Text_FontColor") = Value

            End Set
        End Property

        ''' <summary>
        ''' Holds the font colour for numeric values, with the same empty-string result when unset.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("font color for text that contains a value like a number")> _
        Property TextValue_FontColor() As String
            Get
                Dim returnText As String = ViewState("TextValue_FontColor")
                If returnText Is Nothing Then Return String.Empty
                Return returnText

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("TextValue_FontColor") = Value

            End Set
        End Property

        ''' <summary>
        ''' Holds the control's background colour, with the same empty-string result when unset.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("Set the Background Color of the control")> _
        Property Background_Color() As String
            Get
                Dim returnText As String = ViewState("Background_Color")
                If returnText Is Nothing Then Return String.Empty
                Return returnText

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("Background_Color") = Value

            End Set
        End Property

#End Region

#Region " Property: Links "

        ''' <summary>
        ''' Holds a CSS value for page links, with the same empty-string result when unset.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), _
        DefaultValue(""), Localizable(True), _
        Description("CssStyle for Page Links")> _
        Property CssStyle_PageLinks() As String
            Get
                Dim returnCssString As String = ViewState("CssStyle_PageLinks")
                If returnCssString Is Nothing Then Return String.Empty
                Return returnCssString

            End Get
            Set(ByVal Value As String)

                'Below value would be "target" value
                ViewState("CssStyle_PageLinks") = Value

            End Set
        End Property

#End Region

#End Region

#Region " Support: Modal Progress "

        ''' <summary>
        ''' Unlike the style properties, the modal-progress getters fall back to a concrete value,
        ''' so an unset font colour reads as #C0C0C0 even though DefaultValue says empty. Assigning
        ''' Nothing makes the getter return this fallback again.
        ''' </summary>
        <Bindable(True), Category("Modal Progress Properties"), _
            DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Modal_Progress_FontColor() As String
            Get
                Dim savedValue As String = ViewState("Modal_Progress_FontColor")
                If savedValue Is Nothing Then Return "#C0C0C0"
                Return savedValue

            End Get
            Set(ByVal Value As String)

                ViewState("Modal_Progress_FontColor") = Value

            End Set
        End Property

        ''' <summary>
        ''' An unset background colour reads as #000000.
        ''' </summary>
        <Bindable(True), Category("Modal Progress Properties"), _
            DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Modal_Progress_BGColor() As String
            Get
                Dim savedValue As String = ViewState("Modal_Progress_BGColor")
                If savedValue Is Nothing Then Return "#000000"
                Return savedValue

            End Get
            Set(ByVal Value As String)

                ViewState("Modal_Progress_BGColor") = Value

            End Set
        End Property

        ''' <summary>
        ''' An unset border colour reads as #404040.
        ''' </summary>
        <Bindable(True), Category("Modal Progress Properties"), _
            DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Modal_Progress_BorderColor() As String
            Get
                Dim savedValue As String = ViewState("Modal_Progress_BorderColor")
                If savedValue Is Nothing Then Return "#404040"
                Return savedValue

            End Get
            Set(ByVal Value As String)

                ViewState("Modal_Progress_BorderColor") = Value

            End Set
        End Property

        ''' <summary>
        ''' Kept as a string rather than a number: an unset value reads as "101010", and whatever is
        ''' set comes back unchanged with no numeric check.
        ''' </summary>
        <Bindable(True), Category("Modal Progress Properties"), _
            DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Modal_Progress_ZIndex() As String
            Get
                Dim savedValue As String = ViewState("Modal_Progress_ZIndex")
                If savedValue Is Nothing Then Return "101010"
                Return savedValue

            End Get
            Set(ByVal Value As String)

                ViewState("Modal_Progress_ZIndex") = Value

            End Set
        End Property

#End Region

    End Class

End Namespace
