' Builds the server-side control tree for a crawler report page: a top strip with four image links
' to sibling report pages, a summary of domain name, crawler visits and pages crawled, and status
' lights for robots.txt and sitemap.xml, followed by a graph area inside an UpdatePanel. Both
' builder routines append to panelContainer, so that panel must already exist and the control must
' be on a Page before either runs. The menu routine keeps the labels and status images in fields
' so other members can change their placeholder text and images after construction. The graph
' routine wires two image buttons as async postback triggers for its panel and then hands off to
' two further graph routines.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Crawler_Report
    Inherits WebControl

    ''' <summary>
    ''' Assigned only by module_HKB_Dashboard_Graphs and holds the UpdatePanel that the two graph
    ''' buttons refresh; it stays Nothing until that routine runs.
    ''' </summary>
    Private updatePanel_HKB_Container_Graph As UpdatePanel
    ''' <summary>
    ''' Shared parent for both builder routines; each adds its content here, so the order of the
    ''' calls decides the order on the page.
    ''' </summary>
    Private panelContainer As Panel



    ''' <summary>
    ''' Status light for robots.txt, kept as a field so its ImageUrl can be swapped after
    ''' module_HKB_MainMenu sets the initial green light.
    ''' </summary>
    Private img_Robots As Image
    ''' <summary>
    ''' Status light for sitemap.xml, handled the same way as img_Robots.
    ''' </summary>
    Private img_Sitemap As Image

    ''' <summary>
    ''' Holds the placeholder domain text until other code replaces it; it is Nothing before
    ''' module_HKB_MainMenu runs.
    ''' </summary>
    Private lbl_HKB_Crawler_DomainName As Label
    ''' <summary>
    ''' Label for the pages-crawled count, starting with the placeholder "15".
    ''' </summary>
    Private lbl_HKB_Landing_PagesCrawled As Label
    ''' <summary>
    ''' Label for the crawler-visit count, also starting with the placeholder "15".
    ''' </summary>
    Private lbl_HKB_Landing_CrawlerVisits As Label

    ''' <summary>
    ''' Builds a one-row table with three cells: a 300px 2x2 grid of navigation images, a 350px
    ''' summary panel and a 200px file-check panel. Page must be set because Page.ClientScript is
    ''' read first.
    ''' </summary>
    Private Sub module_HKB_MainMenu()
        Dim clntScript As ClientScriptManager = Page.ClientScript
        ' Me.GetType returns the runtime type, so every GetWebResourceUrl call below resolves the
        ' embedded resource names against that type's assembly.
        Dim typThis As Type = Me.GetType

        Dim tblContainer_HKB As New Table
        With tblContainer_HKB
            .CellPadding = 0
            .CellSpacing = 0
            ' The outer table takes its width, CSS class and tooltip from the control's own
            ' properties, so those set on the control are applied here.
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .CssClass = CssClass
            .ToolTip = ToolTip
        End With
        panelContainer.Controls.Add(tblContainer_HKB)

        Dim tr_MainRow As New TableRow
        tblContainer_HKB.Controls.Add(tr_MainRow)

        Dim td_Left As New TableCell
        With td_Left
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
        End With
        tr_MainRow.Controls.Add(td_Left)

        ' The inner grid is 2 rows by 2 cells of 150x32px, so 2×150 = 300px wide and 2×32 = 64px
        ' high, exactly filling td_Left.
        Dim tblDetails_HKB As New Table
        With tblDetails_HKB
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
        End With
        td_Left.Controls.Add(tblDetails_HKB)

        Dim tr_Details_Row1 As New TableRow
        tblDetails_HKB.Controls.Add(tr_Details_Row1)

        Dim td_Details_Landing_Link As New TableCell
        With td_Details_Landing_Link
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tr_Details_Row1.Controls.Add(td_Details_Landing_Link)

        Dim hl_Landing_Link As New HyperLink
        With hl_Landing_Link
            ' Prefixing with the control's ID gives each link an ID derived from this instance's
            ' ID.
            .ID = ID + "_hl_LandingPage_Link"
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.ib_Landings.png")
            ' The "~/" path is application-relative, and HyperLink resolves it against the
            ' application root when it renders; Target "_self" keeps navigation in the same window
            ' or frame.
            .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
            .Target = "_self"
            .ToolTip = "Examine actual current page landing results from search engines"
        End With
        td_Details_Landing_Link.Controls.Add(hl_Landing_Link)

        Dim td_Details_Keyword_Link As New TableCell
        With td_Details_Keyword_Link
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tr_Details_Row1.Controls.Add(td_Details_Keyword_Link)

        Dim hl_Keywords_Link As New HyperLink
        With hl_Keywords_Link
            .ID = ID + "_hl_Keywords_Link"
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.ib_Keywords.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Keyword.aspx"
            .Target = "_self"
            .ToolTip = "This is a detailed view into the actual keywords used to locate your website."
        End With
        td_Details_Keyword_Link.Controls.Add(hl_Keywords_Link)

        Dim tr_Details_Row2 As New TableRow
        tblDetails_HKB.Controls.Add(tr_Details_Row2)

        Dim td_Details_Crawlers_Link As New TableCell
        With td_Details_Crawlers_Link
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tr_Details_Row2.Controls.Add(td_Details_Crawlers_Link)

        Dim hl_Crawlers_Link As New HyperLink
        With hl_Crawlers_Link
            .ID = ID + "_hl_Crawlers_Link"
            ' Of the four links, only the crawler link uses an "_ON" image, which sets it apart
            ' from the other three.
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.ib_Crawlers_ON.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
            .Target = "_self"
            .ToolTip = "Examine and confirm that your website is being crawled by search engines."
        End With
        td_Details_Crawlers_Link.Controls.Add(hl_Crawlers_Link)

        Dim td_Details_RampartLink As New TableCell
        With td_Details_RampartLink
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tr_Details_Row2.Controls.Add(td_Details_RampartLink)

        Dim hl_Rampart_Link As New HyperLink
        With hl_Rampart_Link
            .ID = ID + "_hl_Rampart_Link"
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.ib_Rampart.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Rampart.aspx"
            .Target = "_self"
            .ToolTip = "This is a primitive defense system built into the HKB project, to protect your website" _
                & " from bad crawlers"
        End With
        td_Details_RampartLink.Controls.Add(hl_Rampart_Link)

        ' Middle cell of the main row, with a status-panel image as a non-repeating background
        ' behind the summary table placed inside it.
        Dim td_CrawlerSummary As New TableCell
        With td_CrawlerSummary
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "350px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, clntScript.GetWebResourceUrl(typThis, "HKB_Project.HKB_BG_StatusPanel_300x64.png"))
            .Style.Add("background-repeat", "no-repeat")
            .VerticalAlign = VerticalAlign.Top
        End With
        tr_MainRow.Controls.Add(td_CrawlerSummary)

        ' Summary table with a full-width header row and two label/value rows; the 240 + 100
        ' column widths add up to its 340px width.
        Dim tbl_Crawler_Summary As New Table
        With tbl_Crawler_Summary
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "340px")
            .Attributes.Add("border", "0")
        End With
        td_CrawlerSummary.Controls.Add(tbl_Crawler_Summary)

        '//row #1 - domain name;
        Dim trw_Crawler_Summary_1 As New TableRow
        tbl_Crawler_Summary.Controls.Add(trw_Crawler_Summary_1)

        Dim tdr_Crawler_Summary_1 As New TableCell
        With tdr_Crawler_Summary_1
            ' Spans both columns so the domain name uses the full 340px row instead of the 240px
            ' label column.
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "22px")
            .Style.Add(HtmlTextWriterStyle.Width, "340")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
        End With
        trw_Crawler_Summary_1.Controls.Add(tdr_Crawler_Summary_1)

        ' Created as a field rather than a local so its placeholder text can be replaced with the
        ' real domain later.
        lbl_HKB_Crawler_DomainName = New Label
        With lbl_HKB_Crawler_DomainName
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "www.yourdomain.com"
        End With
        tdr_Crawler_Summary_1.Controls.Add(lbl_HKB_Crawler_DomainName)

        '//row #2 - Registered Crawler Visits;
        Dim trw_Crawler_Summary_2 As New TableRow
        tbl_Crawler_Summary.Controls.Add(trw_Crawler_Summary_2)

        Dim tdr_Crawler_Summary_2_1 As New TableCell
        With tdr_Crawler_Summary_2_1
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "240")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Registered Crawler Visits:"
        End With
        trw_Crawler_Summary_2.Controls.Add(tdr_Crawler_Summary_2_1)

        Dim tdr_Crawler_Summary_2_2 As New TableCell
        With tdr_Crawler_Summary_2_2
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "100")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
            ' The cell is given text "15" and then also receives lbl_HKB_Landing_CrawlerVisits,
            ' which holds its own "15".
            .Text = "15"
        End With
        trw_Crawler_Summary_2.Controls.Add(tdr_Crawler_Summary_2_2)

        ' This visit-count label goes into the right-hand value column of row 2, aligned right.
        lbl_HKB_Landing_CrawlerVisits = New Label
        With lbl_HKB_Landing_CrawlerVisits
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
            .Text = "15"
        End With
        tdr_Crawler_Summary_2_2.Controls.Add(lbl_HKB_Landing_CrawlerVisits)

        '//row # 3 - Total Pages Crawled;
        Dim trw_Crawler_Summary_3 As New TableRow
        tbl_Crawler_Summary.Controls.Add(trw_Crawler_Summary_3)

        Dim tdr_Crawler_Summary_3_1 As New TableCell
        With tdr_Crawler_Summary_3_1
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "240")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Total Pages Crawled:"
        End With
        trw_Crawler_Summary_3.Controls.Add(tdr_Crawler_Summary_3_1)

        ' The pages-crawled value cell sets no colour of its own; its label sets
        ' TextValue_FontColor instead.
        Dim tdr_Crawler_Summary_3_2 As New TableCell
        With tdr_Crawler_Summary_3_2
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "100")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
        End With
        trw_Crawler_Summary_3.Controls.Add(tdr_Crawler_Summary_3_2)

        ' Same pattern as the visit count: a field-backed label so the count can be written after
        ' the layout is built.
        lbl_HKB_Landing_PagesCrawled = New Label
        With lbl_HKB_Landing_PagesCrawled
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
            .Text = "15"
        End With
        tdr_Crawler_Summary_3_2.Controls.Add(lbl_HKB_Landing_PagesCrawled)

        '//next column;
        Dim tdr_RobotSitemapChecks As New TableCell
        ' Third cell of the main row; its inner table splits 200px into 70% / 30%, which is 140px
        ' for the file name and 60px for its status light.
        With tdr_RobotSitemapChecks
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_MainRow.Controls.Add(tdr_RobotSitemapChecks)

        Dim tbl_RobotSitemapChecks As New Table
        With tbl_RobotSitemapChecks
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Attributes.Add("border", "0")
        End With
        tdr_RobotSitemapChecks.Controls.Add(tbl_RobotSitemapChecks)

        '//row # 1 - robots/sitemap check header;
        Dim tr_RobotSitemapChecks_Checking_Files As New TableRow
        tbl_RobotSitemapChecks.Controls.Add(tr_RobotSitemapChecks_Checking_Files)

        Dim tdr_RobotSitemapChecks_Checking_Files As New TableCell
        With tdr_RobotSitemapChecks_Checking_Files
            .CssClass = CssStyle_Text
            ' Spanning both columns lets the header text sit across the whole 200px panel.
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "70%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "Checking Required Files"
        End With
        tr_RobotSitemapChecks_Checking_Files.Controls.Add(tdr_RobotSitemapChecks_Checking_Files)

        '//row # 2 - robots.txt check;
        Dim tr_RobotSitemapChecks_Robot_Header As New TableRow
        tbl_RobotSitemapChecks.Controls.Add(tr_RobotSitemapChecks_Robot_Header)

        Dim tdr_RobotSitemapChecks_Robot_Header_1 As New TableCell
        With tdr_RobotSitemapChecks_Robot_Header_1
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "70%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Robots.txt"
        End With
        tr_RobotSitemapChecks_Robot_Header.Controls.Add(tdr_RobotSitemapChecks_Robot_Header_1)

        Dim tdr_RobotSitemapChecks_Robot_Header_2 As New TableCell
        With tdr_RobotSitemapChecks_Robot_Header_2
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "30%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
        End With
        tr_RobotSitemapChecks_Robot_Header.Controls.Add(tdr_RobotSitemapChecks_Robot_Header_2)

        ' Every build starts with the green LED; any other state comes from a later change to this
        ' field's ImageUrl.
        img_Robots = New Image
        With img_Robots
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.led_Green.png")
        End With
        tdr_RobotSitemapChecks_Robot_Header_2.Controls.Add(img_Robots)

        '//row # 3 - sitemap.xml check;
        Dim tr_RobotSitemapChecks_Sitemap_Header As New TableRow
        tbl_RobotSitemapChecks.Controls.Add(tr_RobotSitemapChecks_Sitemap_Header)

        Dim tdr_RobotSitemapChecks_Sitemap_Header_1 As New TableCell
        With tdr_RobotSitemapChecks_Sitemap_Header_1
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "70%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Sitemap.xml"
        End With
        tr_RobotSitemapChecks_Sitemap_Header.Controls.Add(tdr_RobotSitemapChecks_Sitemap_Header_1)

        Dim tdr_RobotSitemapChecks_Sitemap_Header_2 As New TableCell
        With tdr_RobotSitemapChecks_Sitemap_Header_2
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "30%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
        End With
        tr_RobotSitemapChecks_Sitemap_Header.Controls.Add(tdr_RobotSitemapChecks_Sitemap_Header_2)

        ' Starts with the same green LED resource as img_Robots; the two lights are independent
        ' fields.
        img_Sitemap = New Image
        With img_Sitemap
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = clntScript.GetWebResourceUrl(typThis, "HKB_Project.led_Green.png")
        End With
        tdr_RobotSitemapChecks_Sitemap_Header_2.Controls.Add(img_Sitemap)

    End Sub

#Region "     HKB_Graph                   Sub Modules "
    ''' <summary>
    ''' Builds the graph section inside a conditional UpdatePanel, with a 200px column of graph
    ''' buttons beside a 650x450px graph cell, and then runs the two graph routines. Buttons and
    ''' handlers are attached each time this runs, so in ASP.NET it must run again on postback, with
    ''' the same IDs, before events are raised, or the clicks are not handled.
    ''' </summary>
    Private Sub module_HKB_Dashboard_Graphs()
        Dim cls As ClientScriptManager = Page.ClientScript
        Dim typThis As Type = Me.GetType()

        Me.updatePanel_HKB_Container_Graph = New UpdatePanel
        With updatePanel_HKB_Container_Graph
            .ID = ID & "_updatePanel_HKB_Container_Graph"
            ' With Conditional mode, this panel refreshes only when one of its triggers or child
            ' controls posts back, not on every async postback on the page.
            .ChildrenAsTriggers = True
            .UpdateMode = UpdatePanelUpdateMode.Conditional
        End With
        ' Added after anything module_HKB_MainMenu placed in panelContainer if that ran first, so
        ' the graphs follow the menu.
        panelContainer.Controls.Add(updatePanel_HKB_Container_Graph)

        Dim pnlGraph_Container As New Panel
        With pnlGraph_Container
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        ' Child controls of an UpdatePanel built in code must go into ContentTemplateContainer to
        ' be part of the area it re-renders.
        updatePanel_HKB_Container_Graph.ContentTemplateContainer.Controls.Add(pnlGraph_Container)

        Dim tblGraph_Container As New Table
        With tblGraph_Container
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        pnlGraph_Container.Controls.Add(tblGraph_Container)

        Dim trGraph_Blank_Row As New TableRow
        tblGraph_Container.Controls.Add(trGraph_Blank_Row)

        ' Header bar spanning both columns of the second row, showing a left-centred,
        ' non-repeating title image on a #333333 background.
        Dim tdGraph_Blank_Cell As New TableCell
        With tdGraph_Blank_Cell
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cls.GetWebResourceUrl(typThis, "HKB_Project.img_Crawlers_ChartsGraphs.png"))
            .Style.Add("background-position", "left center")
            .Style.Add("background-repeat", "no-repeat")
        End With
        trGraph_Blank_Row.Controls.Add(tdGraph_Blank_Cell)

        Dim trGraph_Container_Row As New TableRow
        tblGraph_Container.Controls.Add(trGraph_Container_Row)

        ' Left column of the graph row; it holds a 200px table of one 32px row for each graph
        ' button.
        Dim tdGraph_Links_TableTr As New TableCell
        With tdGraph_Links_TableTr
            .Style.Add(HtmlTextWriterStyle.Height, "250px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .VerticalAlign = VerticalAlign.Top
        End With
        trGraph_Container_Row.Controls.Add(tdGraph_Links_TableTr)

        Dim tblGraph_Link_Container As New Table
        With tblGraph_Link_Container
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tdGraph_Links_TableTr.Controls.Add(tblGraph_Link_Container)

        Dim trGrap_Link_1 As New TableRow
        tblGraph_Link_Container.Controls.Add(trGrap_Link_1)

        Dim tdGraph_Link_1 As New TableCell
        With tdGraph_Link_1
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        trGrap_Link_1.Controls.Add(tdGraph_Link_1)

        Dim ib_GraphLink_1 As New ImageButton
        With ib_GraphLink_1
            .ID = ID + "_ib_SE_CrawlerCount_Graph"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cls.GetWebResourceUrl(typThis, "HKB_Project.ib_SE_CrawlerCounts_Graph.png")
            ' Clicking runs ib_SE_Graph_CrawlerCount_Click on the server; the trigger below makes
            ' that click an async postback of this panel.
            AddHandler .Click, AddressOf Me.ib_SE_Graph_CrawlerCount_Click
        End With
        tdGraph_Link_1.Controls.Add(ib_GraphLink_1)

        Dim imgTrigger_1 As New AsyncPostBackTrigger
        With imgTrigger_1
            ' Must equal the button's ID set above (ID & "_ib_SE_CrawlerCount_Graph"); if either
            ' string changes without the other, the trigger no longer finds its button.
            .ControlID = ID & "_ib_SE_CrawlerCount_Graph"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Graph.Triggers.Add(imgTrigger_1)

        Dim trGrap_Link_2 As New TableRow
        tblGraph_Link_Container.Controls.Add(trGrap_Link_2)

        Dim tdGraph_Link_2 As New TableCell
        With tdGraph_Link_2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        trGrap_Link_2.Controls.Add(tdGraph_Link_2)

        Dim ib_GraphLink_2 As New ImageButton
        With ib_GraphLink_2
            .ID = ID + "_ib_SE_CrawlerTimeLanded_Graph"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cls.GetWebResourceUrl(typThis, "HKB_Project.ib_SE_CrawlerTime_Graph.png")
            AddHandler .Click, AddressOf Me.ib_SE_Graph_CrawlerTimeLanded_Click
        End With
        tdGraph_Link_2.Controls.Add(ib_GraphLink_2)

        ' Second trigger, paired with ib_GraphLink_2 in the same way; its ControlID must match
        ' "_ib_SE_CrawlerTimeLanded_Graph" appended to ID.
        Dim imgTrigger_2 As New AsyncPostBackTrigger
        With imgTrigger_2
            .ControlID = ID & "_ib_SE_CrawlerTimeLanded_Graph"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Graph.Triggers.Add(imgTrigger_2)

        ' The graph cell is stored in a field before the two graph routines run, so anything they
        ' add through that field lands in this 650x450px cell.
        td_HKB_Graph_Container_Image_Container = New TableCell
        With td_HKB_Graph_Container_Image_Container
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .VerticalAlign = VerticalAlign.Top
        End With
        trGraph_Container_Row.Controls.Add(td_HKB_Graph_Container_Image_Container)

        ' The bar graph routine runs before the time-landed routine, so if both add content to the
        ' same container, the bar graph's content comes first.
        module_HKB_Graph_Statistics_BarGraph()

        module_HKB_Graph_Statistics_TimeLanded()

    End Sub
#End Region

End Class
End Namespace
