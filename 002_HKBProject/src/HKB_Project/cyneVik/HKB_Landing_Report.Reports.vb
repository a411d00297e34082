' Builds the report area of the HKB_Landing_Report web control out of nested server-side tables,
' panels, labels and images. module_HKB_Dashboard_Reports lays out a two-column table inside
' panelContainer. The left column holds six image buttons, each wired to a click handler and
' registered as an asynchronous postback trigger of updatePanel_HKB_Container. The right column is
' a data cell that the method then hands to six report builders in turn;
' module_HKB_Report_DirectPageLandings, one of them, puts a scrolling panel with a header row
' there and keeps an empty cell in a field. module_HKB_Graph_PayPerClick_TimeLanded separately
' fills td_HKB_Graph_Container_Image_Container with a titled frame around a static graph image.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Dynamic

Imports System.Web.UI.DataVisualization
Imports System.Web.UI.DataVisualization.Charting

Imports AjaxControlToolkit

Imports HKB_Project.HKB.Logic

Namespace HKB_Project.cyneVik

Partial Public Class HKB_Landing_Report : Inherits WebControl

#Region "Local Module Global Controls"

    ''' <summary>
    ''' Outer panel of the pay-per-click graph frame; it stays Nothing until
    ''' module_HKB_Graph_PayPerClick_TimeLanded runs, and each run replaces it.
    ''' </summary>
    Private panel_Graph_PayPerClick_TimeLanded As Panel

    ''' <summary>
    ''' The graph picture itself; its ImageUrl is an application file path rather than an embedded
    ''' resource, so it shows whatever that file holds when the page is requested.
    ''' </summary>
    Private img_PayPerClick_LandingTime_Graph As Image

    ''' <summary>
    ''' Second-row cell of the direct page landings table, spanning both header columns and left
    ''' empty when built; it is held in a field so it stays reachable after
    ''' module_HKB_Report_DirectPageLandings returns.
    ''' </summary>
    Private td_LJR_DPL_Report_Container As TableCell
    ''' <summary>
    ''' Right-hand cell of the dashboard table that the report builders add into;
    ''' module_HKB_Dashboard_Reports must create it before calling them, or their Controls.Add calls
    ''' throw a NullReferenceException.
    ''' </summary>
    Private td_HKB_Report_Container_Data_Container As TableCell
    ''' <summary>
    ''' Scrolling panel for the direct page landings report, set by
    ''' module_HKB_Report_DirectPageLandings.
    ''' </summary>
    Private panel_Report_DirectPageLandings As Panel
#End Region

#Region "Local Module Global Properties"
#End Region

#Region "Local Module Functions"

#Region "Report - Landings by Time for Pay Per Click 21 Day Ads"

    ''' <summary>
    ''' Builds a panel holding a one-column table of four rows: a 26px title bar, a 16px spacer, a
    ''' 400px image row and another 16px spacer. td_HKB_Graph_Container_Image_Container must already
    ''' exist, since the panel is added straight into it.
    ''' </summary>
    Private Sub module_HKB_Graph_PayPerClick_TimeLanded()
        ' GetWebResourceUrl resolves an embedded resource name into a URL, looking in the assembly
        ' of the type passed in; Me.GetType() is the runtime type, so a subclass in another
        ' assembly would be looked up there.
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim thisType As Type = Me.GetType()

        ' Each call creates and adds a fresh panel and overwrites the field, so two calls in one
        ' request leave two graph frames in the container with only the second held by the field.
        Me.panel_Graph_PayPerClick_TimeLanded = New Panel
        With Me.panel_Graph_PayPerClick_TimeLanded
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            ' "auto 0px" sets the top and bottom margins to auto and the left and right margins to
            ' 0.
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .Visible = True
        End With
        Me.td_HKB_Graph_Container_Image_Container.Controls.Add(Me.panel_Graph_PayPerClick_TimeLanded)

        Dim tblGraphContainer As New Table
        With tblGraphContainer
            .CellPadding = 0
            .CellSpacing = 0
            ' CssClass and Background_Color come from the control's own properties, so the frame
            ' follows however the host page styles the control.
            .CssClass = CssClass
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
        End With
        Me.panel_Graph_PayPerClick_TimeLanded.Controls.Add(tblGraphContainer)

        Dim tr_GraphHeader As New TableRow
        tblGraphContainer.Controls.Add(tr_GraphHeader)

        Dim td_GraphHeader As New TableCell
        With td_GraphHeader
            .Style.Add(HtmlTextWriterStyle.Height, "26px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            ' Right alignment plus 10px right padding places the title and help icon against the
            ' right edge of the dark title bar.
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tr_GraphHeader.Controls.Add(td_GraphHeader)

        Dim lbl_GraphHeaderText As New Label
        With lbl_GraphHeaderText
            .CssClass = Me.CssStyle_LabelText
            ' Label renders Text as HTML, so the &nbsp; entity becomes a non-breaking space before
            ' the help icon.
            .Text = "21 Day Pay Per Click Marketing Campaigns&nbsp;"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
        End With
        td_GraphHeader.Controls.Add(lbl_GraphHeaderText)

        ' A plain Image, not an ImageButton, so clicking it posts nothing back; only the cursor
        ' suggests it is clickable. With an ID of "rpt1" it becomes
        ' "rpt1_Landings_PayPerClick_ByTime_Graph_HelpIcon"; in Visual Basic a Nothing ID
        ' concatenates as an empty string, leaving just the suffix.
        Dim ib_LandingTime_Help As New Image
        With ib_LandingTime_Help
            .ID = Me.ID & "_Landings_PayPerClick_ByTime_Graph_HelpIcon"
            ' The name has to match a resource embedded in the assembly and declared with
            ' WebResourceAttribute for the returned URL to serve the icon.
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_GraphHeader.Controls.Add(ib_LandingTime_Help)

        '   - Empty Separator -
        Dim tr_GraphSpaceSeparator As New TableRow()
        tblGraphContainer.Controls.Add(tr_GraphSpaceSeparator)

        ' Spacer cell; 16px is set both through the Height property and the inline style.
        Dim tdGraphSpaceSeparator As New TableCell()
        With tdGraphSpaceSeparator
            .ColumnSpan = 1
            .Height = 16
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            ' Unit.ToString keeps the unit, so a control Width of 850 pixels gives "850px" here.
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tr_GraphSpaceSeparator.Controls.Add(tdGraphSpaceSeparator)

        '   - Graph of Page Landing by Time -
        Dim GraphRow As New TableRow()
        tblGraphContainer.Controls.Add(GraphRow)

        Dim td_GraphImage As New TableCell()
        ' The image cell is bottom-aligned and centred, so a picture shorter than 400px sits at
        ' the bottom middle of the row.
        With td_GraphImage
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "400px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .VerticalAlign = VerticalAlign.Bottom
        End With
        GraphRow.Controls.Add(td_GraphImage)

        Me.img_PayPerClick_LandingTime_Graph = New Image()
        With Me.img_PayPerClick_LandingTime_Graph
            ' "~/" is resolved against the application root when the Image renders, so the path
            ' does not depend on the folder of the page hosting the control.
            .ImageUrl = "~/cyneVik/HKB/images/HKB_PayPerClicks_TimeGraph.png"
            .ImageAlign = ImageAlign.AbsMiddle
        End With
        td_GraphImage.Controls.Add(Me.img_PayPerClick_LandingTime_Graph)

        '   - Empty Separator -
        Dim tr_ImageSpaceSeparator_Bottom As New TableRow()
        tblGraphContainer.Controls.Add(tr_ImageSpaceSeparator_Bottom)

        ' Bottom spacer mirrors the top one but sets its height only through the inline style.
        Dim tdGraphSpaceSeparator_Bottom As New TableCell()
        With tdGraphSpaceSeparator_Bottom
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "16px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        tr_ImageSpaceSeparator_Bottom.Controls.Add(tdGraphSpaceSeparator_Bottom)

    End Sub

#End Region

#Region "Report - Data Reports Control Container "

    ''' <summary>
    ''' Builds the dashboard: a bordered table the width of the control, a header row spanning two
    ''' columns, then one row holding a 200px button column and a 650px data cell, into which the
    ''' six report builders are added in order. panelContainer and updatePanel_HKB_Container must be
    ''' created before this runs.
    ''' </summary>
    Private Sub module_HKB_Dashboard_Reports()
        Dim cs As ClientScriptManager = Me.Page.ClientScript
        Dim thisType As Type = Me.GetType()

        Dim pnl_ReportsContainer As New Panel
        With pnl_ReportsContainer
            ' The wrapping panel and the table are both sized from the control's Width, so they
            ' track the width the host page gives the control.
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
        End With
        Me.panelContainer.Controls.Add(pnl_ReportsContainer)

        Dim tblHKBContainer As New Table()
        With tblHKBContainer
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        pnl_ReportsContainer.Controls.Add(tblHKBContainer)

        '   - Header -
        Dim tr_ContainerHeader As New TableRow()
        tblHKBContainer.Controls.Add(tr_ContainerHeader)

        Dim td_ContainerHeader As New TableCell()
        With td_ContainerHeader
            ' ColumnSpan 2 makes the header cover both the button column and the data column of
            ' the row below.
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            ' The header carries no text; its content is a background image pinned to the
            ' left-centre and not repeated.
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(thisType, "HKB_Project.img_Landings_DataReports.png"))
            .Style.Add("background-position", "left center")
            .Style.Add("background-repeat", "no-repeat")
        End With
        tr_ContainerHeader.Controls.Add(td_ContainerHeader)

        '   - Data Report Label Buttons -
        Dim tr_ReportLabelButtons As New TableRow()
        tblHKBContainer.Controls.Add(tr_ReportLabelButtons)

        Dim td_ReportLabelButtons As New TableCell()
        ' Left column, dark and top-aligned, so the buttons stack from its top edge whatever the
        ' height of the data cell beside it.
        With td_ReportLabelButtons
            .Style.Add(HtmlTextWriterStyle.Height, "250px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .VerticalAlign = VerticalAlign.Top
        End With
        tr_ReportLabelButtons.Controls.Add(td_ReportLabelButtons)

        '   - Row buttons left, reports right - 
        Dim tblReportButtonsContainer As New Table()
        ' A nested table gives each report button its own 32px row inside the 200px column.
        With tblReportButtonsContainer
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Attributes.Add("border", "0")
        End With
        td_ReportLabelButtons.Controls.Add(tblReportButtonsContainer)

        '   - Property Page Landings Hour Counter -
        Dim tr_LandingsReportButtons As New TableRow()
        tblReportButtonsContainer.Controls.Add(tr_LandingsReportButtons)

        Dim td_LandingsReportButtons As New TableCell()
        With td_LandingsReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_LandingsReportButtons.Controls.Add(td_LandingsReportButtons)

        ' Because this button is created in code, it has to be rebuilt with the same ID on every
        ' postback before events are raised, or its Click handler does not run.
        Dim ib_LandingsReport As New ImageButton
        With ib_LandingsReport
            .ID = Me.ID & "_ib_SE_PageLandings_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_DirectPageLandings.png")
            AddHandler .Click, AddressOf ib_SE_Report_Direct_PageLandings_Click
            .ToolTip = "This is just like a page view counter, only it does not count crawlers and bots, so it's much more accurate."
        End With
        td_LandingsReportButtons.Controls.Add(ib_LandingsReport)

        ' The trigger's ControlID repeats the button's ID string; if one is changed without the
        ' other the trigger no longer points at the button. While they match, a click does a
        ' partial update of updatePanel_HKB_Container instead of a full page postback.
        Dim updateTrigger_ib_SE_PageLandings_Report As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_PageLandings_Report
            .ControlID = Me.ID & "_ib_SE_PageLandings_Report"
            .EventName = "click"
        End With
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_PageLandings_Report)

        '   - Page Bounce Rate Report -
        Dim tr_BounceRateReportButtons As New TableRow()
        ' Each of the next five rows repeats the same three steps as the landings row: a 32px
        ' cell, an ImageButton with a control-prefixed ID and its own click handler, and an
        ' AsyncPostBackTrigger using that same ID.
        tblReportButtonsContainer.Controls.Add(tr_BounceRateReportButtons)

        Dim td_BounceRateReportButtons As New TableCell()
        With td_BounceRateReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_BounceRateReportButtons.Controls.Add(td_BounceRateReportButtons)

        Dim ib_BounceReport As New ImageButton
        With ib_BounceReport
            ' For a control ID of "rpt1" this button is "rpt1_ib_SE_BounceRate_Count", the same
            ' string the trigger below uses.
            .ID = Me.ID & "_ib_SE_BounceRate_Count"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_PageBounceRates.png")
            AddHandler .Click, AddressOf ib_SE_Report_BounceRate_Click
            .ToolTip = "This measures how many page bounces your getting on a per page basis. If a user lands on the page, and clicks back to the search engine, then a negative mark is given to that page, thus called a page bounce."
        End With
        td_BounceRateReportButtons.Controls.Add(ib_BounceReport)

        Dim updateTrigger_ib_SE_BounceRate_Count As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_BounceRate_Count
            .ControlID = Me.ID & "_ib_SE_BounceRate_Count"
            .EventName = "click"
        End With
        ' Without this trigger the bounce rate button would cause a full postback rather than an
        ' asynchronous one.
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_BounceRate_Count)

        '   - Click Throughs Count-
        Dim tr_ClickThroughReportButtons As New TableRow()
        tblReportButtonsContainer.Controls.Add(tr_ClickThroughReportButtons)

        Dim td_ClickThroughReportButtons As New TableCell()
        With td_ClickThroughReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_ClickThroughReportButtons.Controls.Add(td_ClickThroughReportButtons)

        Dim ib_ClickThroughReport As New ImageButton
        With ib_ClickThroughReport
            ' ID suffix and trigger ControlID must stay identical, as with the buttons above.
            .ID = Me.ID & "_ib_SE_ClickThrough_Count"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_SiteClickThroughs.png")
            AddHandler .Click, AddressOf ib_SE_Report_ClickThrough_Click
            .ToolTip = "Examine how many programmed click throughs landed on a per page basis. A click through is when a user lands on your website, and then continues on to other pages because it is of interest to them."
        End With
        td_ClickThroughReportButtons.Controls.Add(ib_ClickThroughReport)

        Dim updateTrigger_ib_SE_ClickThrough_Count As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_ClickThrough_Count
            .ControlID = Me.ID & "_ib_SE_ClickThrough_Count"
            .EventName = "click"
        End With
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_ClickThrough_Count)

        '   - Paid for Click Counts Keywords Reports -
        Dim tr_PayPerClickReportButtons As New TableRow()
        tblReportButtonsContainer.Controls.Add(tr_PayPerClickReportButtons)

        Dim td_PayPerClickReportButtons As New TableCell()
        With td_PayPerClickReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_PayPerClickReportButtons.Controls.Add(td_PayPerClickReportButtons)

        Dim ib_PayPerClickReport As New ImageButton
        With ib_PayPerClickReport
            ' The pay-per-click button follows the same ID-and-trigger pairing.
            .ID = Me.ID & "_ib_SE_PayPerClicks_Count"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_PayPerClicks.png")
            AddHandler .Click, AddressOf ib_SE_Report_PayPerClicks_Click
            .ToolTip = "Examine and confirm the accounting of all pay per click activity. See which ads are working, and ones are not."
        End With
        td_PayPerClickReportButtons.Controls.Add(ib_PayPerClickReport)

        Dim updateTrigger_ib_SE_PayPerClicks_Count As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_PayPerClicks_Count
            .ControlID = Me.ID & "_ib_SE_PayPerClicks_Count"
            .EventName = "click"
        End With
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_PayPerClicks_Count)

        '   - Backlinks Count-
        Dim tr_BackLinksReportButtons As New TableRow()
        tblReportButtonsContainer.Controls.Add(tr_BackLinksReportButtons)

        Dim td_BackLinksReportButtons As New TableCell()
        With td_BackLinksReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_BackLinksReportButtons.Controls.Add(td_BackLinksReportButtons)

        Dim ib_BackLinksReport As New ImageButton
        With ib_BackLinksReport
            ' The backlinks button follows the same ID-and-trigger pairing.
            .ID = Me.ID & "_ib_SE_BackLinks_Count"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_BackLinks.png")
            AddHandler .Click, AddressOf ib_SE_Report_Backlinks_Click
            .ToolTip = "Examine and analyse all backlink landings within the last 21 days. Backlinks are an important receipe to increasing your page rank level (1-10). The more websites that link to you, the higher your ranking will be."
        End With
        td_BackLinksReportButtons.Controls.Add(ib_BackLinksReport)

        Dim updateTrigger_ib_SE_BackLinks_Count As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_BackLinks_Count
            .ControlID = Me.ID & "_ib_SE_BackLinks_Count"
            .EventName = "click"
        End With
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_BackLinks_Count)

        '   - Landing Page Journel 7 Day Roll -
        Dim tr_LandingJournelReportButtons As New TableRow()
        tblReportButtonsContainer.Controls.Add(tr_LandingJournelReportButtons)

        Dim td_LandingJournelReportButtons As New TableCell()
        With td_LandingJournelReportButtons
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        tr_LandingJournelReportButtons.Controls.Add(td_LandingJournelReportButtons)

        Dim ib_LandingJournelReport As New ImageButton
        With ib_LandingJournelReport
            ' Last button row; its trigger below completes the six registered on the update panel.
            .ID = Me.ID & "_ib_SE_LandingJournel_7Day"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_SE_LandingPageJournel.png")
            AddHandler .Click, AddressOf ib_SE_Report_LandingJournel_7Day_Click
            .ToolTip = "View and analyse all page landings in the last 7 days. Weak page landings are a valid indicator to a poorly designed website."
        End With
        td_LandingJournelReportButtons.Controls.Add(ib_LandingJournelReport)

        Dim updateTrigger_ib_SE_LandingJournel_7Day As New AsyncPostBackTrigger
        With updateTrigger_ib_SE_LandingJournel_7Day
            .ControlID = Me.ID & "_ib_SE_LandingJournel_7Day"
            .EventName = "click"
        End With
        Me.updatePanel_HKB_Container.Triggers.Add(updateTrigger_ib_SE_LandingJournel_7Day)

        '   - Container for Property Landings Report ALL -
        td_HKB_Report_Container_Data_Container = New TableCell()
        With td_HKB_Report_Container_Data_Container
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .VerticalAlign = VerticalAlign.Top
        End With
        ' Added to the same row as the button cell, making it the second column. The builders that
        ' follow append in call order, so the direct page landings panel renders first in this
        ' cell and the landing journal report last.
        tr_ReportLabelButtons.Controls.Add(td_HKB_Report_Container_Data_Container)

        '   - Direct Page Landings Report -
        module_HKB_Report_DirectPageLandings()

        '   - Page Bounce Rate Report -
        module_HKB_Report_PageBounce()

        '   - Site click through Report -
        module_HKB_Report_SiteClickThroughs()

        '   - Paid for Click Counts Keywords Reports -
        module_HKB_Report_PayPerClick_7Day()

        '   - Backlinks Count -
        module_HKB_Report_BackLinks_7Days()

        '   - Landing Page Journel 7 Day Roll -
        module_HKB_Report_LandingJournel_7Day()

    End Sub

    ''' <summary>
    ''' Builds the direct page landings frame: a 650px wide, 800px tall panel holding a 625px table
    ''' whose header row has a 600px description cell and a 25px count cell, plus a second row with
    ''' one cell spanning both.
    ''' </summary>
    Private Sub module_HKB_Report_DirectPageLandings()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim thisType As Type = Me.GetType()

        Dim HKB_WebSiteName As String = HttpContext.Current.Request.Url.Host.ToUpper()

        Me.panel_Report_DirectPageLandings = New Panel
        With Me.panel_Report_DirectPageLandings
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            ' With vertical scrollbars, content taller than 800px scrolls inside the panel instead
            ' of stretching the dashboard row.
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' Requires td_HKB_Report_Container_Data_Container to exist; module_HKB_Dashboard_Reports
        ' creates it before calling this method.
        td_HKB_Report_Container_Data_Container.Controls.Add(Me.panel_Report_DirectPageLandings)

        Dim tblDirectPageLandingsReport As New Table()
        With tblDirectPageLandingsReport
            .CellPadding = 0
            .CellSpacing = 0
            ' 625px is the sum of the two header cells, 600 + 25, and leaves the table 25px
            ' narrower than the 650px panel around it.
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
        End With
        Me.panel_Report_DirectPageLandings.Controls.Add(tblDirectPageLandingsReport)

        Dim trLabelHeader As New TableRow()
        tblDirectPageLandingsReport.Controls.Add(trLabelHeader)

        Dim tdReportDescription As New TableCell()
        With tdReportDescription
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "600px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        trLabelHeader.Controls.Add(tdReportDescription)

        Dim lbl_ReportDescription As New Label
        With lbl_ReportDescription
            .CssClass = Me.CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            ' The &nbsp; entities render as non-breaking spaces, because Label does not encode its
            ' Text.
            .Text = "Direct Page Landings from a Search Engine or Keyword Campaign&nbsp;&nbsp;"
        End With
        tdReportDescription.Controls.Add(lbl_ReportDescription)

        Dim ib_LandingsReportHelp As New Image
        With ib_LandingsReportHelp
            ' This help icon's suffix differs from the graph's help icon, so the two get distinct
            ' IDs on the same page.
            .ID = Me.ID & "_Landing_PageStatistics_HelpIcon"
            .ImageUrl = cs.GetWebResourceUrl(thisType, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        tdReportDescription.Controls.Add(ib_LandingsReportHelp)

        Dim tdCountLabelHeader As New TableCell()
        ' Header for the count column, sharing the dark background of the description cell so the
        ' two read as one bar.
        With tdCountLabelHeader
            .Style.Add(HtmlTextWriterStyle.Height, "26px")
            .Style.Add(HtmlTextWriterStyle.Width, "25px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "regular")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        trLabelHeader.Controls.Add(tdCountLabelHeader)

        Dim lbl_CountLabelHeader As New Label()
        With lbl_CountLabelHeader
            .CssClass = Me.CssStyle_Text
            .Text = "Count"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
        End With
        tdCountLabelHeader.Controls.Add(lbl_CountLabelHeader)

        '   - Row Landing Page Summary -
        Dim trLabelRow_Readings As New TableRow()
        tblDirectPageLandingsReport.Controls.Add(trLabelRow_Readings)

        td_LJR_DPL_Report_Container = New TableCell()
        With td_LJR_DPL_Report_Container
            ' ColumnSpan 2 lets this cell cover both the description and count columns of the
            ' header row.
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        trLabelRow_Readings.Controls.Add(td_LJR_DPL_Report_Container)

    End Sub

#End Region


#End Region

End Class

End Namespace
