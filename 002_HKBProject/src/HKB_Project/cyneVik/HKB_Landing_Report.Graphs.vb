' Builds the graph section of the landing report control as nested server-side tables: a dark
' header strip across the top, a left column of five image buttons, and a right-hand cell that
' holds one panel per graph. module_HKB_Dashboard_Graphs builds this frame, attaches each button's
' Click to a handler on the class and registers a matching AsyncPostBackTrigger on
' updatePanel_HKB_Container, then calls the graph builders. Every builder appends its panel to the
' shared td_HKB_Graph_Container_Image_Container cell, so the builders only work after the frame
' step has created that cell. Panels and graph images are kept in fields so other members can
' reach them after the build.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Landing_Report
        Inherits WebControl


#Region "             Objects & Variables     "

        ''' <summary>
        ''' Shared right-hand cell of the button row. Each graph builder appends its panel here, so
        ''' it must already be assigned by module_HKB_Dashboard_Graphs when a builder runs;
        ''' otherwise the Controls.Add call throws a NullReferenceException.
        ''' </summary>
        Private td_HKB_Graph_Container_Image_Container As System.Web.UI.WebControls.TableCell

        ' SE Page Graphs
        Private panel_Graph_LandingCounts_Total As Panel
        ''' <summary>
        ''' These panel fields, like panel_Graph_LandingCounts_Total above, are assigned by their
        ''' own builder and all start with Visible = True, so after the build every graph panel
        ''' renders stacked in the shared cell.
        ''' </summary>
        Private panel_Graph_LandingCounts_TimeLanded As Panel
        Private panel_Graph_BackLinks_TimeLanded As Panel

        ' Update Panel
        Private updatePanel_HKB_Container As UpdatePanel

        ''' <summary>
        ''' Graph image fields get fixed app-relative PNG paths from the builders; code that changes
        ''' ImageUrl has to run after the builders, or the builder will overwrite its value with the
        ''' new Image.
        ''' </summary>
        Private img_LandingCount_Graph_BarGraph_II As Image
        Private img_LandingCount_LandingTime_Graph As Image
        Private img_BackLinks_LandingTime_Graph As Image

#End Region
#Region "             Common Modules          "


        ''' <summary>
        ''' Builds the graph frame and wires the buttons, then fills the graph cell. It needs
        ''' updatePanel_HKB_Container to be assigned already, because each button's trigger is added
        ''' to that panel's Triggers collection. The handler methods named in AddHandler must exist
        ''' on this class for the code to compile.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Graphs()

            ' GetWebResourceUrl resolves embedded resources against the assembly of the type
            ' passed in; [GetType]() is the runtime type of this instance, and the brackets are
            ' needed because GetType is a VB keyword.
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = [GetType]()

            ' Instantiate Panel Container
            Dim panelContainer As New Panel
            With panelContainer
                ' Width is the control's Unit; for example a Width of 850px gives ToString
                ' "850px", so the outer panel takes the control's own width.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With

            ' The Me qualifier is what targets the class member here; a bare panelContainer would
            ' name the local panel just created and the call would try to add that panel to
            ' itself.
            Me.panelContainer.Controls.Add(panelContainer)

            ' Main layout table with two columns: the 200px button column on the left and the
            ' graph cell on the right, both in trBtnRow_1.
            Dim tblMain As New Table
            With tblMain
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            panelContainer.Controls.Add(tblMain)


            '### HEADER ROW, HELP TEXT

            Dim trHeader As New TableRow
            tblMain.Controls.Add(trHeader)

            Dim tdHeader As New TableCell
            With tdHeader
                ' Spans both cells of the button row below, so the header strip covers the nav
                ' column and the graph cell.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                ' The resource name must match an embedded web resource in the assembly of cstype,
                ' or the generated URL will not serve the image.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(cstype, "HKB_Project.img_Landings_ChartsGraphs.png"))

                ' CSS3 Compliant
                .Style.Add("background-position", "left center")
                ' Raw CSS property names are used for position and repeat; together they draw the
                ' header image once, pinned to the left middle of the 32px strip.
                .Style.Add("background-repeat", "no-repeat")
            End With
            trHeader.Controls.Add(tdHeader)


            '### BUTTON NAVIGAION TO GRAPHS
            Dim trBtnRow_1 As New TableRow
            tblMain.Controls.Add(trBtnRow_1)

            ' Left navigation cell; top vertical alignment keeps the 32px button rows stacked from
            ' the top of its 250px height.
            Dim tdBtnCell_NavImageLeft As New TableCell
            With tdBtnCell_NavImageLeft
                .Style.Add(HtmlTextWriterStyle.Height, "250px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .VerticalAlign = VerticalAlign.Top
            End With
            trBtnRow_1.Controls.Add(tdBtnCell_NavImageLeft)

            ' Inner table with one row per graph button, rows A to E, each holding a single 200px
            ' cell.
            Dim tblBtnContainer As New Table
            With tblBtnContainer
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Attributes.Add("border", "0")
            End With
            tdBtnCell_NavImageLeft.Controls.Add(tblBtnContainer)

            Dim trButtonList_Row_A As New TableRow
            tblBtnContainer.Controls.Add(trButtonList_Row_A)

            ' ### SE PAGE LANDINGS GRAPH BUTTON AND TRIGGER
            Dim tdButtonList_Row_A_SEPageLanding_Checkmark As New TableCell
            With tdButtonList_Row_A_SEPageLanding_Checkmark
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trButtonList_Row_A.Controls.Add(tdButtonList_Row_A_SEPageLanding_Checkmark)

            Dim ib_SE_PageLanding_Count As ImageButton = New ImageButton()
            With ib_SE_PageLanding_Count
                ' The button ID is prefixed with the control's ID so several instances of the
                ' control on one page give distinct button IDs; the trigger below builds the same
                ' string.
                .ID = ID & "_ib_SE_PageLanding_Count"
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_SE_PageLanding_Count.png")
                ' Because the button is created in code, it has to be rebuilt with the same ID and
                ' handler on the postback for ASP.NET to raise this Click event.
                AddHandler .Click, New ImageClickEventHandler(AddressOf Me.ib_SE_Graph_PageLandings_Click)
                .ToolTip = "Examine by graph which search engines produce the best results"
            End With
            tdButtonList_Row_A_SEPageLanding_Checkmark.Controls.Add(ib_SE_PageLanding_Count)

            Dim trigger_ib_SE_PageLanding_Count As New AsyncPostBackTrigger
            With trigger_ib_SE_PageLanding_Count
                ' ControlID must equal the button ID set above character for character; if one is
                ' renamed without the other, the trigger no longer points at the button.
                .ControlID = ID & "_ib_SE_PageLanding_Count"
                ' Names the ImageButton's Click event, so clicking the button makes an
                ' asynchronous postback for the update panel instead of a full page postback.
                .EventName = "click"
            End With
            ' Fails with a NullReferenceException if updatePanel_HKB_Container has not been
            ' created before this method runs.
            updatePanel_HKB_Container.Triggers.Add(trigger_ib_SE_PageLanding_Count)


            ' ### TIME LANDED GRAPH BUTTON AND IMAGE
            Dim trButtonList_Row_B As New TableRow
            tblBtnContainer.Controls.Add(trButtonList_Row_B)

            ' Row B follows the same pattern as row A: a 32px by 200px cell, a button with a
            ' control-prefixed ID, a Click handler and a matching trigger.
            Dim tdButtonList_Row_B_SEPageLanding_Header As New TableCell
            With tdButtonList_Row_B_SEPageLanding_Header
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trButtonList_Row_B.Controls.Add(tdButtonList_Row_B_SEPageLanding_Header)

            ' Build Graph Image Button
            Dim ib_SE_TimeLanded_Graph As ImageButton = New ImageButton()
            With ib_SE_TimeLanded_Graph
                .ID = ID & "_ib_SE_TimeLanded_Graph"
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_SE_TimeLanded_Graph.png")
                ' Time landed button goes to its own handler; the trigger below uses the same ID
                ' suffix, "_ib_SE_TimeLanded_Graph".
                AddHandler .Click, New ImageClickEventHandler(AddressOf Me.ib_SE_Graph_TimeLanded_Click)
                .ToolTip = "Learn what time of day that you get the most landings"
            End With
            tdButtonList_Row_B_SEPageLanding_Header.Controls.Add(ib_SE_TimeLanded_Graph)

            ' Create a new trigger object
            Dim trigger_ib_SE_TimeLanded_Graph As New AsyncPostBackTrigger
            With trigger_ib_SE_TimeLanded_Graph
                .ControlID = ID & "_ib_SE_TimeLanded_Graph"
                .EventName = "click"
            End With
            ' Each added trigger is one more entry in the update panel's Triggers collection, so
            ' each of the five buttons refreshes the same update panel.
            updatePanel_HKB_Container.Triggers.Add(trigger_ib_SE_TimeLanded_Graph)


            ' ### LAST 30 DAY ANALYTICS GRAPH BUTTON AND TRIGGER
            Dim trButtonList_Row_C As New TableRow
            tblBtnContainer.Controls.Add(trButtonList_Row_C)

            ' Row C holds the button whose tooltip describes a 30 day view.
            Dim tdButtonList_Row_C_SEPageLanding_30Days_Header As New TableCell
            With tdButtonList_Row_C_SEPageLanding_30Days_Header
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trButtonList_Row_C.Controls.Add(tdButtonList_Row_C_SEPageLanding_30Days_Header)

            Dim ib_SE_Page_Graph_30Day As ImageButton = New ImageButton()
            With ib_SE_Page_Graph_30Day
                .ID = ID & "_ib_SE_Page_Graph_30Day"
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_SE_PageLanding_30DayCountChart.png")
                ' The handler wired here is ib_SE_Graph_PageLandings_21Day_Click; the button ID
                ' and trigger use the "_ib_SE_Page_Graph_30Day" suffix.
                AddHandler .Click, New ImageClickEventHandler(AddressOf Me.ib_SE_Graph_PageLandings_21Day_Click)
                .ToolTip = "Examine by graph activity within the last 30 days."
            End With
            tdButtonList_Row_C_SEPageLanding_30Days_Header.Controls.Add(ib_SE_Page_Graph_30Day)

            Dim trigger_ib_SE_Page_Graph_30Day As New AsyncPostBackTrigger
            With trigger_ib_SE_Page_Graph_30Day
                .ControlID = ID & "_ib_SE_Page_Graph_30Day"
                .EventName = "click"
            End With
            updatePanel_HKB_Container.Triggers.Add(trigger_ib_SE_Page_Graph_30Day)


            ' ### PAY PER CLICK GRAPH BUTTON AND TRIGGER
            Dim trButtonList_Row_D As New TableRow
            tblBtnContainer.Controls.Add(trButtonList_Row_D)

            ' Row D holds the pay per click time button.
            Dim tdButtonList_Row_D_PayPerClick_Time_Header As New TableCell
            With tdButtonList_Row_D_PayPerClick_Time_Header
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trButtonList_Row_D.Controls.Add(tdButtonList_Row_D_PayPerClick_Time_Header)

            Dim ib_SE_PayPerClick_Time As ImageButton = New ImageButton()
            With ib_SE_PayPerClick_Time
                .ID = ID & "_ib_SE_PayPerClick_Time"
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_SE_PayPerClicks_Time.png")
                ' The pay per click button goes to ib_SE_Graph_PayPerClick_21Days_Click; the
                ' trigger's local variable name differs, but its ControlID matches the button ID.
                AddHandler .Click, New ImageClickEventHandler(AddressOf Me.ib_SE_Graph_PayPerClick_21Days_Click)
                .ToolTip = "Examine by graph what time of the day produces the best pay per click results."
            End With
            tdButtonList_Row_D_PayPerClick_Time_Header.Controls.Add(ib_SE_PayPerClick_Time)

            Dim trigger_ib_ib_SE_PayPerClick_Time As New AsyncPostBackTrigger
            With trigger_ib_ib_SE_PayPerClick_Time
                .ControlID = ID & "_ib_SE_PayPerClick_Time"
                .EventName = "click"
            End With
            updatePanel_HKB_Container.Triggers.Add(trigger_ib_ib_SE_PayPerClick_Time)


            ' ### BACKLINKS GRAPH BUTTON AND TRIGGER
            Dim trButtonList_Row_E As New TableRow
            tblBtnContainer.Controls.Add(trButtonList_Row_E)

            ' Row E, the last button row, holds the backlink time button.
            Dim tdButtonList_Row_E_BackLink_Time_Header As New TableCell
            With tdButtonList_Row_E_BackLink_Time_Header
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trButtonList_Row_E.Controls.Add(tdButtonList_Row_E_BackLink_Time_Header)

            Dim ib_SE_BackLink_Time As ImageButton = New ImageButton()
            With ib_SE_BackLink_Time
                .ID = ID & "_ib_SE_BackLink_Time"
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_SE_BackLinks_Time.png")
                ' The backlink button goes to ib_SE_Graph_BackLink_21Days_Click, with its trigger
                ' registered right after.
                AddHandler .Click, New ImageClickEventHandler(AddressOf Me.ib_SE_Graph_BackLink_21Days_Click)
                .ToolTip = "Examine by graph what time of day produces the most backlink landings"
            End With
            tdButtonList_Row_E_BackLink_Time_Header.Controls.Add(ib_SE_BackLink_Time)

            Dim trigger_ib_SE_BackLink_Time As New AsyncPostBackTrigger
            With trigger_ib_SE_BackLink_Time
                .ControlID = ID & "_ib_SE_BackLink_Time"
                .EventName = "click"
            End With
            updatePanel_HKB_Container.Triggers.Add(trigger_ib_SE_BackLink_Time)


            ' ### GRAPH CONTAINER
            td_HKB_Graph_Container_Image_Container = New TableCell
            With td_HKB_Graph_Container_Image_Container
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .VerticalAlign = VerticalAlign.Top
            End With
            ' Added after the nav cell, so it renders as the second column of trBtnRow_1, under
            ' the right part of the header cell that spans two columns.
            trBtnRow_1.Controls.Add(td_HKB_Graph_Container_Image_Container)

            ' ### GRAPH PANELS
            ' build panels for each graph. the activity of the image_btn will hide and show the panels accordingly
            ' ### MODULE #### BUILD GRAPHS AND PANELS
            Me.module_HKB_Graph_LandingCount_Total()
            ' Each builder appends one panel to the graph cell. With all panels visible, the call
            ' order is their top-to-bottom order on the page, so reordering these calls reorders
            ' the graphs.
            Me.module_HKB_Graph_LandingCount_TimeLanded()
            Me.module_HKB_Graph_LandingCount_30Day()
            Me.module_HKB_Graph_PayPerClick_TimeLanded()
            Me.module_HKB_Graph_BackLinks_TimeLanded()
        End Sub  ' module_HKB_Dashboard_Graphs()

        ''' <summary>
        ''' Builds the page landings bar graph panel: a 650 by 450 table with a title row holding
        ''' the label and help icon, a spacer, a graph cell and a bottom spacer. Its panel gets no
        ''' ID, so ASP.NET generates one.
        ''' </summary>
        Private Sub module_HKB_Graph_LandingCount_Total()
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = [GetType]()

            ' The panel is stored in a field before its contents are built, so other members can
            ' toggle this whole graph through one control.
            panel_Graph_LandingCounts_Total = New Panel
            With panel_Graph_LandingCounts_Total
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .Visible = True
            End With
            td_HKB_Graph_Container_Image_Container.Controls.Add(panel_Graph_LandingCounts_Total)

            Dim tblContainer As New Table
            With tblContainer
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                ' Background_Color is a member of the class; its value goes straight into the
                ' inline background-color style of the graph table.
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
                .Attributes.Add("border", "0")
            End With
            panel_Graph_LandingCounts_Total.Controls.Add(tblContainer)


            ' ### GRAPH TITLE ROW
            Dim tr_GraphTitle As New TableRow
            tblContainer.Controls.Add(tr_GraphTitle)

            ' Title Row - Title Cell
            Dim td_GraphTitle As New TableCell
            With td_GraphTitle
                ' The title cell spans two columns, although every other row in this table has a
                ' single cell.
                .ColumnSpan = 2

                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr_GraphTitle.Controls.Add(td_GraphTitle)

            ' ### Floating Text Label
            Dim lbl_GraphTitle As New Label
            With lbl_GraphTitle
                ' CssStyle_LabelText gives the shared label class, while the inline bold weight
                ' and Text_FontColor color are added on top of it.
                .CssClass = CssStyle_LabelText
                ' Label writes its Text without encoding, so the &nbsp; entity renders as a
                ' non-breaking gap between the title and the help icon.
                .Text = "Direct Search Engine Page Landings&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            td_GraphTitle.Controls.Add(lbl_GraphTitle)

            Dim img_GraphTitle_HelpIcon As New Image
            With img_GraphTitle_HelpIcon
                ' Me.ID and ID are the same property; the prefix keeps this icon's ID separate
                ' across control instances.
                .ID = Me.ID & "_Landing_PageLandings_Graph_HelpIcon"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                ' The pointer cursor only changes how the icon looks on hover; no click handling
                ' is attached to the icon in this method.
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            td_GraphTitle.Controls.Add(img_GraphTitle_HelpIcon)


            ' ### SPACER ROW BETWEEN TITLE AND GRAPH
            Dim trSpacer01 As New TableRow
            tblContainer.Controls.Add(trSpacer01)

            Dim tdSpacer01 As New TableCell
            With tdSpacer01
                .ColumnSpan = 2
                ' Both the Height property (1) and an inline 16px height are set on the spacer;
                ' the inline style is what sets the spacer row's visible height.
                .Height = 1

                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                ' Sizes the spacer to the control's Width rather than to the 650px table, e.g.
                ' "850px" if the control is 850px wide.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer01.Controls.Add(tdSpacer01)


            ' ### GRAPH HEADER
            Dim trGraphHeader As New TableRow
            tblContainer.Controls.Add(trGraphHeader)

            Dim tdGraphHeader As New TableCell
            With tdGraphHeader
                ' The graph cell is 640 by 440 and centered, so the image sits horizontally in the
                ' middle of the 650px table.
                .Style.Add(HtmlTextWriterStyle.Width, "640px")
                .Style.Add(HtmlTextWriterStyle.Height, "440px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            End With
            trGraphHeader.Controls.Add(tdGraphHeader)

            ' ## GRAPH: Landing Count - Bar Graph
            img_LandingCount_Graph_BarGraph_II = New Image
            With img_LandingCount_Graph_BarGraph_II
                .ImageAlign = ImageAlign.Middle
                ' The Image control resolves the "~/" prefix against the application root, so the
                ' PNG must exist under that folder of the site.
                .ImageUrl = "~/cyneVik/HKB/images/HKB_LandingCount_BarGraph.png"
            End With
            tdGraphHeader.Controls.Add(img_LandingCount_Graph_BarGraph_II)


            ' ### SPACER ROW BELOW GRAPH
            Dim trSpacer02 As New TableRow
            tblContainer.Controls.Add(trSpacer02)

            Dim tdSpacer02 As New TableCell
            With tdSpacer02
                .ColumnSpan = 2
                .Height = 1
                ' Sets the Width property from the control's Unit and also adds the same value as
                ' an inline width style.
                .Width = Width

                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer02.Controls.Add(tdSpacer02)

        End Sub


        ''' <summary>
        ''' Builds the landings by hour of day panel. It has the same row layout as the total graph,
        ''' but the panel and graph image get control-prefixed IDs, the table takes the control's
        ''' CssClass, and the graph cell is 400px tall and bottom-aligned.
        ''' </summary>
        Private Sub module_HKB_Graph_LandingCount_TimeLanded()
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = [GetType]()

            panel_Graph_LandingCounts_TimeLanded = New Panel
            With panel_Graph_LandingCounts_TimeLanded
                ' This panel gets an explicit ID based on the control's ID, unlike the total and
                ' backlink panels, so its client ID is predictable.
                .ID = ID & "_panel_Graph_LandingCounts_TimeLanded"
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .Visible = True
            End With
            td_HKB_Graph_Container_Image_Container.Controls.Add(panel_Graph_LandingCounts_TimeLanded)

            Dim tblContainer As New Table
            With tblContainer
                .CellPadding = 0
                .CellSpacing = 0
                ' Copies the control's own CssClass onto the graph table; the total graph's table
                ' does not get this class.
                .CssClass = CssClass
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
                .Attributes.Add("border", "0")
            End With
            panel_Graph_LandingCounts_TimeLanded.Controls.Add(tblContainer)


            ' ### GRAPH TITLE ROW
            Dim tr_GraphTitle As New TableRow
            tblContainer.Controls.Add(tr_GraphTitle)

            ' Title Row - Title Cell
            Dim td_GraphTitle As New TableCell
            With td_GraphTitle
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr_GraphTitle.Controls.Add(td_GraphTitle)

            ' ### Floating Text Label
            Dim lbl_GraphTitle As New Label
            With lbl_GraphTitle
                .CssClass = CssStyle_LabelText
                .Text = "Total Landing Times Sorted By Hour of Day&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            td_GraphTitle.Controls.Add(lbl_GraphTitle)

            Dim img_GraphTitle_HelpIcon As New Image
            With img_GraphTitle_HelpIcon
                .ID = ID & "_img_LandingCount_TimeOfDay_Graph_HelpIcon"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            td_GraphTitle.Controls.Add(img_GraphTitle_HelpIcon)


            ' ### SPACER ROW 01 
            Dim trSpacer01 As New TableRow
            tblContainer.Controls.Add(trSpacer01)

            Dim tdSpacer01 As New TableCell
            With tdSpacer01
                ' A span of 1 is the default; every row of this table has one cell, so its columns
                ' line up.
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer01.Controls.Add(tdSpacer01)


            ' ### GRAPH ROW
            Dim trGraphHeader As New TableRow
            tblContainer.Controls.Add(trGraphHeader)

            Dim tdGraphHeader As New TableCell
            With tdGraphHeader
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                ' Bottom alignment keeps the image at the foot of the 400px cell when the picture
                ' is shorter than the cell.
                .VerticalAlign = VerticalAlign.Bottom
            End With
            trGraphHeader.Controls.Add(tdGraphHeader)

            ' ## GRAPH: Landing Count - Time Graph
            img_LandingCount_LandingTime_Graph = New Image
            With img_LandingCount_LandingTime_Graph
                ' The image ID is prefixed with the control's ID; the backlink graph image gets no
                ' ID.
                .ID = ID & "_img_LandingCount_LandingTime_Graph"
                .ImageUrl = "~/cyneVik/HKB/images/HKB_LandingCount_TimeGraph.png"
                ' AbsMiddle lines up the middle of the image with the middle of the surrounding
                ' line of text instead of the baseline.
                .ImageAlign = ImageAlign.AbsMiddle
            End With
            tdGraphHeader.Controls.Add(img_LandingCount_LandingTime_Graph)


            ' ### SPACER ROW BELOW GRAPH
            Dim trSpacer02 As New TableRow
            tblContainer.Controls.Add(trSpacer02)

            Dim tdSpacer02 As New TableCell
            With tdSpacer02
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer02.Controls.Add(tdSpacer02)
        End Sub

        ''' <summary>
        ''' Builds the 21 day backlinks panel, using the same layout as the hour of day builder: a
        ''' title label with a help icon, a spacer, a 400px bottom-aligned graph cell and a closing
        ''' spacer. Neither the panel nor the graph image gets an ID.
        ''' </summary>
        Private Sub module_HKB_Graph_BackLinks_TimeLanded()
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = [GetType]()

            panel_Graph_BackLinks_TimeLanded = New Panel
            With panel_Graph_BackLinks_TimeLanded
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .Visible = True
            End With
            td_HKB_Graph_Container_Image_Container.Controls.Add(panel_Graph_BackLinks_TimeLanded)

            Dim tblContainer As New Table
            With tblContainer
                .CellPadding = 0
                .CellSpacing = 0
                ' As in the hour of day graph, the table takes the control's CssClass together
                ' with the Background_Color inline style.
                .CssClass = CssClass
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
                .Attributes.Add("border", "0")
            End With
            panel_Graph_BackLinks_TimeLanded.Controls.Add(tblContainer)


            ' ### GRAPH TITLE ROW
            Dim tr_GraphTitle As New TableRow
            tblContainer.Controls.Add(tr_GraphTitle)

            ' Title Row - Title Cell
            Dim td_GraphTitle As New TableCell
            With td_GraphTitle
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr_GraphTitle.Controls.Add(td_GraphTitle)

            ' ### Floating Text Label
            Dim lbl_GraphTitle As New Label
            With lbl_GraphTitle
                .CssClass = CssStyle_LabelText
                ' Label text is written without encoding, so the trailing &nbsp; keeps a fixed gap
                ' before the help icon.
                .Text = "21 Day Website Backlinks that you created&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            td_GraphTitle.Controls.Add(lbl_GraphTitle)

            Dim img_GraphTitle_HelpIcon As New Image
            With img_GraphTitle_HelpIcon
                ' The help icon ID combines the control's ID with a suffix unique to this graph,
                ' so the three help icons never share an ID.
                .ID = ID & "_Landings_BackLinks_ByTime_Graph_HelpIcon"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            td_GraphTitle.Controls.Add(img_GraphTitle_HelpIcon)


            ' ### SPACER ROW 01 
            Dim trSpacer01 As New TableRow
            tblContainer.Controls.Add(trSpacer01)

            Dim tdSpacer01 As New TableCell
            With tdSpacer01
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer01.Controls.Add(tdSpacer01)


            ' ### GRAPH ROW
            Dim trGraphHeader As New TableRow
            tblContainer.Controls.Add(trGraphHeader)

            Dim tdGraphHeader As New TableCell
            With tdGraphHeader
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                ' The same bottom alignment as the hour of day graph, so both time graphs line up
                ' at the foot of their cells.
                .VerticalAlign = VerticalAlign.Bottom
            End With
            trGraphHeader.Controls.Add(tdGraphHeader)

            ' ## GRAPH: BackLinks - Time Graph
            img_BackLinks_LandingTime_Graph = New Image
            With img_BackLinks_LandingTime_Graph
                ' The app-relative path is resolved from the application root when the image
                ' renders; the file has to exist there, or the browser shows a broken image.
                .ImageUrl = "~/cyneVik/HKB/images/HKB_BackLinks_TimeGraph.png"
                .ImageAlign = ImageAlign.AbsMiddle
            End With
            tdGraphHeader.Controls.Add(img_BackLinks_LandingTime_Graph)


            ' ### SPACER ROW BELOW GRAPH
            Dim trSpacer02 As New TableRow
            tblContainer.Controls.Add(trSpacer02)

            Dim tdSpacer02 As New TableCell
            With tdSpacer02
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                ' The closing spacer takes the control's Width, like the spacer above the graph,
                ' so both spacer rows match the outer frame's width.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            trSpacer02.Controls.Add(tdSpacer02)
        End Sub

#End Region

    End Class
End Namespace
