' Builds a crawler report dashboard and two graph panels at run time, entirely in code.
' module_HKB_Dashboard_Reports creates an UpdatePanel inside panelContainer and lays out a
' two-column table inside it. The left column holds eight image buttons, each wired to a click
' handler and an asynchronous postback trigger; the right column is the data cell. After the
' layout is built, the method calls the report, file and help builders in a fixed order. Each
' graph method builds a titled table around a static PNG chart and appends it to
' td_HKB_Graph_Container_Image_Container, which must already hold a cell when the method runs.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Crawler_Report
    Inherits WebControl

#Region "Enumerations"
#End Region

#Region "Declarations"

    ''' <summary>
    ''' Cells kept at class level so other members can add content to them. This file only assigns
    ''' td_HKB_Report_Container_Data_Container; td_HKB_Graph_Container_Image_Container is read here
    ''' but never assigned, so it must be set before either graph method runs.
    ''' </summary>
    Private td_HKB_Graph_Container_Image_Container, _
            td_HKB_Report_Container_Data_Container As TableCell

    ''' <summary>
    ''' Outer panels of the two graphs. Setting Visible to False on one of them stops the whole
    ''' graph from rendering, because an invisible control does not render its children.
    ''' </summary>
    Private panel_CrawlerStatistics_TimeLanded_Graph, _
            panel_CrawlerStatistics_BarGraph As Panel

    ''' <summary>
    ''' Chart images held in fields rather than locals, so their ImageUrl or alignment can still be
    ''' changed after the graph methods return.
    ''' </summary>
    Private img_CrawlerCount_Graph_BarGraph_II, _
            img_CrawlerCount_LandingTime_Graph_II As Image

#End Region


    ''' <summary>
    ''' Because the buttons are created in code, this method must run on every request, postbacks
    ''' included, and give each button the same ID each time. The Click handlers and triggers only
    ''' fire if the buttons exist before postback events are raised.
    ''' </summary>
    Private Sub module_HKB_Dashboard_Reports()
        'Can be used by any page that wished to display a complete reports package. It is designed to be injected into a landing page, and not as a complete complete webpage with it's own Head or Body.
        Dim csReportDashBoard As ClientScriptManager = Page.ClientScript
        ' GetWebResourceUrl resolves each resource name against the assembly that defines
        ' Me.GetType(). A subclass declared in a different assembly would therefore look for the
        ' PNGs there.
        Dim tpReportDashBoard As Type = Me.GetType()

        ' An UpdatePanel needs a ScriptManager on the page; ASP.NET throws during initialization
        ' if none is present.
        updatePanel_HKB_Container_Report = New UpdatePanel

        With updatePanel_HKB_Container_Report
            ' Each child ID is prefixed with this control's ID so two dashboards on one page do
            ' not clash; an ID of "rpt1" gives "rpt1_updatePanel_HKB_Container_Report".
            .ID = ID & "_updatePanel_HKB_Container_Report"
            .ChildrenAsTriggers = True
            ' In Conditional mode the panel refreshes only when one of its triggers or child
            ' controls posts back, or when Update is called on it.
            .UpdateMode = UpdatePanelUpdateMode.Conditional
        End With

        ' The panel is placed in panelContainer before it is filled. Every later control therefore
        ' joins a tree that is already attached to this control.
        panelContainer.Controls.Add(updatePanel_HKB_Container_Report)

        Dim panelContentTemplate As Panel = New Panel()
        With panelContentTemplate
            ' Width is this control's Unit, so a width of 850 pixels is written as "850px".
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
        End With
        ' Children of a code-built UpdatePanel go into ContentTemplateContainer; adding them to
        ' the panel's own Controls collection throws.
        updatePanel_HKB_Container_Report.ContentTemplateContainer.Controls.Add(panelContentTemplate)


        '*****
        'HKB TableLayoutPanelLayout
        '*****

        Dim tableLayoutPanel As Table = New Table()

        With tableLayoutPanel
            .CellSpacing = 0
            .CellPadding = 0
            ' The outer table matches the control's width. The left cell (200px) plus the data
            ' cell (648px wide with 2px left padding) add up to 850px, so with a Width of 850px
            ' the two columns fill the table exactly.
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With

        panelContentTemplate.Controls.Add(tableLayoutPanel)

        'Table Rows'
        Dim row_HeaderRow As TableRow = New TableRow
        tableLayoutPanel.Controls.Add(row_HeaderRow)

        Dim cell_Header As TableCell = New TableCell
        With cell_Header
            ' Spans both columns of the data row below, so the banner runs across the link column
            ' and the data cell.
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            ' The banner graphic is an embedded resource, pinned to the left by the next two
            ' styles, while any text in the cell is aligned right.
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.img_Crawlers_DataReports.png"))
            .Style.Add("background-position", "left center")
            .Style.Add("background-repeat", "no-repeat")
        End With
        row_HeaderRow.Controls.Add(cell_Header)

        Dim row_DataRow As TableRow = New TableRow
        tableLayoutPanel.Controls.Add(row_DataRow)

        Dim cell_Data_Container_Left As TableCell = New TableCell()
        With cell_Data_Container_Left
            .Style.Add(HtmlTextWriterStyle.Height, "250px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            ' Top alignment keeps the link buttons at the top of the 250px-high column even when
            ' the data cell beside it is taller.
            .VerticalAlign = VerticalAlign.Top
        End With
        row_DataRow.Controls.Add(cell_Data_Container_Left)

        'Left Side'
        Dim tableReportLinks As Table = New Table()
        With tableReportLinks
            .CellSpacing = 0
            .CellPadding = 0
            ' The inner links table is the same 200px as its cell, so every link row is one column
            ' wide and 32px high.
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        cell_Data_Container_Left.Controls.Add(tableReportLinks)

        Dim row_ReportLink_1 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_1)

        Dim cell_ReportLink_1 As TableCell = New TableCell
        With cell_ReportLink_1
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_1.Controls.Add(cell_ReportLink_1)

        'DashBoard_Reports_CrawlerStatictics_ByName'
        Dim ib_DashBoard_Reports_CrawlerStatictics_ALL_Report As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerStatictics_ALL_Report
            ' The button ID and the trigger's ControlID below are built from the same string. If
            ' one is changed without the other, the trigger no longer refers to this button.
            .ID = ID & "_ib_SE_CrawlerStatistics_ALL_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerStatistics_ALL_Report.png")
            ' The handler is attached again each time the tree is rebuilt; a button created
            ' without it would post back with no server-side effect.
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerStatistics_ALL_Click
        End With
        cell_ReportLink_1.Controls.Add(ib_DashBoard_Reports_CrawlerStatictics_ALL_Report)

        Dim apt_Report_CrawlerStatistics_ALL As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerStatistics_ALL
            ' ControlID is matched by ID against this button, which sits inside the UpdatePanel's
            ' content template, so a click posts back asynchronously and only the panel is
            ' refreshed.
            .ControlID = ID & "_ib_SE_CrawlerStatistics_ALL_Report"
            .EventName = "click"
        End With
        ' Each of the eight buttons gets its own trigger in the same collection, one per report or
        ' file link.
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerStatistics_ALL)

        Dim row_ReportLink_2 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_2)

        Dim cell_ReportLink_2 As TableCell = New TableCell
        With cell_ReportLink_2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_2.Controls.Add(cell_ReportLink_2)

        Dim ib_DashBoard_Reports_CrawlerStatictics_Ask_Report As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerStatictics_Ask_Report
            ' Same ID, handler and trigger pattern as the first link; only the suffix, image
            ' resource and handler differ.
            .ID = ID & "_ib_SE_CrawlerStatistics_Ask_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerStatistics_Ask_Report.png")
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerStatistics_Ask_Click
        End With
        cell_ReportLink_2.Controls.Add(ib_DashBoard_Reports_CrawlerStatictics_Ask_Report)

        Dim apt_Report_CrawlerStatistics_Ask As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerStatistics_Ask
            .ControlID = ID & "_ib_SE_CrawlerStatistics_Ask_Report"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerStatistics_Ask)

        Dim row_ReportLink_3 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_3)

        Dim cell_ReportLink_3 As TableCell = New TableCell
        With cell_ReportLink_3
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_3.Controls.Add(cell_ReportLink_3)

        Dim ib_DashBoard_Reports_CrawlerStatictics_Bing_Report As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerStatictics_Bing_Report
            .ID = ID & "_ib_SE_CrawlerStatistics_Bing_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerStatistics_Bing_Report.png")
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerStatistics_Bing_Click
        End With
        cell_ReportLink_3.Controls.Add(ib_DashBoard_Reports_CrawlerStatictics_Bing_Report)

        Dim apt_Report_CrawlerStatistics_Bing As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerStatistics_Bing
            .ControlID = ID & "_ib_SE_CrawlerStatistics_Bing_Report"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerStatistics_Bing)

        Dim row_ReportLink_4 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_4)

        Dim cell_ReportLink_4 As TableCell = New TableCell
        With cell_ReportLink_4
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_4.Controls.Add(cell_ReportLink_4)

        Dim ib_DashBoard_Reports_CrawlerStatictics_Google_Report As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerStatictics_Google_Report
            .ID = ID & "_ib_SE_CrawlerStatistics_Google_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerStatistics_Google_Report.png")
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerStatistics_Google_Click
        End With
        cell_ReportLink_4.Controls.Add(ib_DashBoard_Reports_CrawlerStatictics_Google_Report)

        Dim apt_Report_CrawlerStatistics_Google As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerStatistics_Google
            .ControlID = ID & "_ib_SE_CrawlerStatistics_Google_Report"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerStatistics_Google)

        Dim row_ReportLink_5 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_5)

        Dim cell_ReportLink_5 As TableCell = New TableCell
        With cell_ReportLink_5
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_5.Controls.Add(cell_ReportLink_5)

        Dim ib_DashBoard_Reports_CrawlerStatictics_Yahoo_Report As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerStatictics_Yahoo_Report
            .ID = ID & "_ib_SE_CrawlerStatistics_Yahoo_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerStatistics_Yahoo_Report.png")
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerStatistics_Yahoo_Click
        End With
        cell_ReportLink_5.Controls.Add(ib_DashBoard_Reports_CrawlerStatictics_Yahoo_Report)

        Dim apt_Report_CrawlerStatistics_Yahoo As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerStatistics_Yahoo
            .ControlID = ID & "_ib_SE_CrawlerStatistics_Yahoo_Report"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerStatistics_Yahoo)

        Dim row_ReportLink_6 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_6)

        Dim celL_ReportLink_6 As TableCell = New TableCell
        With celL_ReportLink_6
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_6.Controls.Add(celL_ReportLink_6)

        'DashBoard_Reports_CrawlerJournel_7Day'
        Dim ib_DashBoard_Reports_CrawlerJournel_7Day As ImageButton = New ImageButton()
        With ib_DashBoard_Reports_CrawlerJournel_7Day
            ' The ID suffix here omits "_Report" while the image resource name includes it. The
            ' trigger below must copy the ID suffix, not the resource name.
            .ID = ID & "_ib_SE_CrawlerJournel_7Day"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_CrawlerJournel_7Day_Report.png")
            AddHandler .Click, AddressOf ib_SE_Report_CrawlerJournel_7Day_Click
        End With
        celL_ReportLink_6.Controls.Add(ib_DashBoard_Reports_CrawlerJournel_7Day)

        Dim apt_Report_CrawlerJournel_7Day As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_Report_CrawlerJournel_7Day
            .ControlID = ID & "_ib_SE_CrawlerJournel_7Day"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_Report_CrawlerJournel_7Day)

        Dim row_ReportLink_7 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_7)

        Dim cell_ReportLink_7 As TableCell = New TableCell
        With cell_ReportLink_7
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_7.Controls.Add(cell_ReportLink_7)

        'DashBoard_Reports_Files_RobotsTxt'
        Dim ib_DashBoard_File_RobotsTxt As ImageButton = New ImageButton()
        With ib_DashBoard_File_RobotsTxt
            ' This link, and the sitemap link after it, show file views rather than statistics
            ' reports, but are wired to the panel in the same way.
            .ID = ID & "_ib_SE_RobotsTxt"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_RobotsTxt_File.png")
            AddHandler .Click, AddressOf ib_SE_File_RobotTxt_Click
        End With
        cell_ReportLink_7.Controls.Add(ib_DashBoard_File_RobotsTxt)

        Dim apt_File_RobotsTxt As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_File_RobotsTxt
            .ControlID = ID & "_ib_SE_RobotsTxt"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_File_RobotsTxt)

        Dim row_ReportLink_8 As TableRow = New TableRow
        tableReportLinks.Controls.Add(row_ReportLink_8)

        Dim cell_ReportLink_8 As TableCell = New TableCell
        With cell_ReportLink_8
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        row_ReportLink_8.Controls.Add(cell_ReportLink_8)

        'DashBoard_Reports_File_SiteMapXml'
        Dim ib_DashBoard_File_SitemapXml As ImageButton = New ImageButton()
        With ib_DashBoard_File_SitemapXml
            ' The ID ends in "SitemapXml", and the trigger's ControlID further down repeats that
            ' exact spelling.
            .ID = ID & "_ib_SE_SitemapXml"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = csReportDashBoard.GetWebResourceUrl(tpReportDashBoard, "HKB_Project.ib_SE_SitemapXml_File.png")
            AddHandler .Click, AddressOf ib_SE_File_SitemapXml_Click
        End With
        cell_ReportLink_8.Controls.Add(ib_DashBoard_File_SitemapXml)

        Dim apt_File_SiteMapXml As AsyncPostBackTrigger = New AsyncPostBackTrigger()
        With apt_File_SiteMapXml
            .ControlID = ID & "_ib_SE_SitemapXml"
            .EventName = "click"
        End With
        updatePanel_HKB_Container_Report.Triggers.Add(apt_File_SiteMapXml)

        '*****
        'Data Presentation Table'
        '*****

        'Data Container'
        td_HKB_Report_Container_Data_Container = New TableCell()
        With td_HKB_Report_Container_Data_Container
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            ' The 648px width plus the 2px left padding gives 650px of room, the same width the
            ' graph panels use.
            .Style.Add(HtmlTextWriterStyle.Width, "648px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")
            .VerticalAlign = VerticalAlign.Top
        End With
        ' The data cell is in the row before the report builders below are called, so any of them
        ' that add to it find it set and attached.
        row_DataRow.Controls.Add(td_HKB_Report_Container_Data_Container)

        '*****
        'Report Modules Calls
        '*****

        module_HKB_Report_ALL_ByName()
        ' The builders run in order: the per-engine reports, then the seven-day journal, the two
        ' file views and the help wrapper. Their controls are added to the tree in that same
        ' order.
        module_HKB_Report_Ask_ByName()
        module_HKB_Report_Bing_ByName()
        module_HKB_Report_Google_ByName()
        module_HKB_Report_Yahoo_ByName()

        module_HKB_Report_7Day_Journel()
        module_HKB_File_RobotsTxt()
        module_HKB_File_SitemapXml()

        module_HKB_Modal_Help() 'Provides a Divited Wrapping for a Block of Generalized Help'
    End Sub


    ''' <summary>
    ''' Builds the bar-graph view: an outer 650px panel holding a table with a dark header that has
    ''' a title and help icon, three spacer rows, and the chart image. The image is placed in the
    ''' second spacer row.
    ''' </summary>
    Private Sub module_HKB_Graph_Statistics_BarGraph()
        Dim csAdSense As ClientScriptManager = Page.ClientScript
        Dim tpAdSense As Type = Me.GetType()

        ' Created fresh on each call, so calling twice appends a second copy of the graph to the
        ' container cell.
        panel_CrawlerStatistics_BarGraph = New Panel()
        With panel_CrawlerStatistics_BarGraph
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .Visible = True
        End With

        ' Calling Controls.Add on a Nothing cell throws NullReferenceException, so
        ' td_HKB_Graph_Container_Image_Container must be assigned first.
        td_HKB_Graph_Container_Image_Container.Controls.Add(panel_CrawlerStatistics_BarGraph)

        Dim table_CrawlerGraph_Container As Table = New Table()
        With table_CrawlerGraph_Container
            .CssClass = CssClass
            .CellPadding = 0
            .CellSpacing = 0
            ' The table is 94% of the 650px panel and takes its background from Background_Color
            ' and its classes from this control's CssClass.
            .Style.Add(HtmlTextWriterStyle.Width, "94%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
        End With

        panel_CrawlerStatistics_BarGraph.Controls.Add(table_CrawlerGraph_Container)

        Dim tableRow_HeaderRow As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_HeaderRow)

        Dim td_GraphHeader As TableCell = New TableCell()
        With td_GraphHeader
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "26px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tableRow_HeaderRow.Controls.Add(td_GraphHeader)

        Dim lbl_HeaderTitle_TextOnly As Label = New Label()
        With lbl_HeaderTitle_TextOnly
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            ' Label text is emitted without encoding, so the entity renders as a space between the
            ' title and the help icon.
            .Text = "Crawler Count by Search Engine&nbsp;"
        End With
        td_GraphHeader.Controls.Add(lbl_HeaderTitle_TextOnly)

        'Graph Icon'
        Dim img_GraphHeader_HelpIcon As Image = New Image()
        With img_GraphHeader_HelpIcon
            ' The ID gives the rendered image a predictable element id for each dashboard
            ' instance. The icon is a plain Image with a pointer cursor, so clicking it causes no
            ' server postback.
            .ID = ID & "_Crawlers_Graph_Statistics_Count_HelpIcon"
            .ImageUrl = csAdSense.GetWebResourceUrl(tpAdSense, "HKB_Project.ib_Help_26.png")

            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With

        td_GraphHeader.Controls.Add(img_GraphHeader_HelpIcon)

        'Technote Graph'
        Dim tableRow_Spacer_1 As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_Spacer_1)

        Dim td_Spacer As TableCell = New TableCell()
        With td_Spacer
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            ' Width.ToString writes this control's width; for an 850px control each spacer cell
            ' asks for "850px".
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tableRow_Spacer_1.Controls.Add(td_Spacer)

        Dim tableRow_Spacer_2 As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_Spacer_2)

        Dim td_Spacer_2 As TableCell = New TableCell()
        With td_Spacer_2
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tableRow_Spacer_2.Controls.Add(td_Spacer_2)

        ' Held in a field so its URL can be changed later; the app-relative path is resolved from
        ' the application root and points at a file on disk, not an embedded resource.
        img_CrawlerCount_Graph_BarGraph_II = New Image()

        With img_CrawlerCount_Graph_BarGraph_II
            .ImageAlign = ImageAlign.Middle
            .ImageUrl = "~/cyneVik/HKB/images/HKB_CrawlerCount_BarGraph.png"
        End With
        td_Spacer_2.Controls.Add(img_CrawlerCount_Graph_BarGraph_II)

        Dim tableRow_Spacer_3 As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_Spacer_3)

        Dim td_Spacer_3 As TableCell = New TableCell()
        With td_Spacer_3
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tableRow_Spacer_3.Controls.Add(td_Spacer_3)

    End Sub


    ''' <summary>
    ''' Builds the hour-of-day graph in the same outer shape as the bar graph. Here the table fills
    ''' 100% of the panel, and the chart sits in its own 450 by 650px cell between two spacer rows
    ''' instead of inside a spacer row.
    ''' </summary>
    Private Sub module_HKB_Graph_Statistics_TimeLanded()
        Dim csAdSense As ClientScriptManager = Page.ClientScript
        Dim tpAdSense As Type = Me.GetType()

        panel_CrawlerStatistics_TimeLanded_Graph = New Panel()
        With panel_CrawlerStatistics_TimeLanded_Graph
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .Visible = True
        End With

        ' This uses the same container cell as the bar graph, so if both methods run, the second
        ' panel renders below the first.
        td_HKB_Graph_Container_Image_Container.Controls.Add(panel_CrawlerStatistics_TimeLanded_Graph)

        Dim table_CrawlerGraph_Container As Table = New Table()
        With table_CrawlerGraph_Container
            .CellPadding = 0
            .CellSpacing = 0
            .CssClass = CssClass
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
        End With

        panel_CrawlerStatistics_TimeLanded_Graph.Controls.Add(table_CrawlerGraph_Container)

        'Header'
        Dim tableRow_HeaderRow As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_HeaderRow)

        Dim td_GraphHeader As TableCell = New TableCell()
        With td_GraphHeader
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "26px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            ' Unlike the bar-graph header, this one sets left padding while still aligning its
            ' text right.
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tableRow_HeaderRow.Controls.Add(td_GraphHeader)

        Dim lbl_HeaderTitle_TextOnly As Label = New Label()
        With lbl_HeaderTitle_TextOnly
            ' Uses CssStyle_Text where the bar graph uses CssStyle_LabelText, so the two titles
            ' can be styled separately.
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Crawling Times Sorted By Hour of Day&nbsp;"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
        End With
        td_GraphHeader.Controls.Add(lbl_HeaderTitle_TextOnly)

        'Graph Icon'
        Dim img_GraphHeader_HelpIcon As Image = New Image()
        With img_GraphHeader_HelpIcon
            ' A different suffix from the bar graph's help icon keeps the two icon ids distinct
            ' when both graphs render.
            .ID = ID & "_Crawlers_Graph_Statistics_TimeLanded_HelpIcon"
            .ImageUrl = csAdSense.GetWebResourceUrl(tpAdSense, "HKB_Project.ib_Help_26.png")

            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_GraphHeader.Controls.Add(img_GraphHeader_HelpIcon)

        'Spacer'
        Dim tableRow_Spacer_1 As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_Spacer_1)

        Dim td_Spacer As TableCell = New TableCell()
        With td_Spacer
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tableRow_Spacer_1.Controls.Add(td_Spacer)

        'Technote Graph II
        Dim tableRow_DataImageRow As TableRow = New TableRow
        With tableRow_DataImageRow
        End With
        table_CrawlerGraph_Container.Controls.Add(tableRow_DataImageRow)

        Dim td_GraphImage As TableCell = New TableCell()
        With td_GraphImage
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            ' The cell is sized to the 650px panel and centres the chart horizontally while
            ' keeping it at the top vertically.
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .VerticalAlign = VerticalAlign.Top
        End With
        tableRow_DataImageRow.Controls.Add(td_GraphImage)

        img_CrawlerCount_LandingTime_Graph_II = New Image()

        With img_CrawlerCount_LandingTime_Graph_II
            ' Static app-relative PNG; a chart regenerated under the same path appears on the next
            ' render, unless the browser serves a cached copy.
            .ImageUrl = "~/cyneVik/HKB/images/HKB_CrawlerCount_TimeGraph.png"
            .ImageAlign = ImageAlign.AbsMiddle
        End With
        td_GraphImage.Controls.Add(img_CrawlerCount_LandingTime_Graph_II)

        Dim tableRow_Spacer As TableRow = New TableRow
        table_CrawlerGraph_Container.Controls.Add(tableRow_Spacer)

        Dim td_Spacer_2 As TableCell = New TableCell()
        With td_Spacer_2
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tableRow_Spacer.Controls.Add(td_Spacer_2)
    End Sub


End Class
End Namespace
