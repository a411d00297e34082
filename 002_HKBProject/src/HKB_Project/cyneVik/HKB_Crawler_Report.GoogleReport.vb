Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.DataVisualization.Charting

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Crawler_Report
        Inherits System.Web.UI.WebControls.WebControl

#Region " * * * Class Member Variable Declarations  * * * "

#End Region

#Region " * * * Private Methods * * * "
#Region " * * * Google - By Name - SBN Report Module * * * "
        ''' <summary>
        ''' Builds one collapsible folder per Google report record inside
        ''' td_CR_SBN_GOOGLE_Report_Container. Each folder is a table with a header row (bot name,
        ''' help link, Open toggle), a thin black bar, and a hidden panel holding one table per
        ''' visit with a nonzero page count. The report object is asked for its record count first
        ''' so the array can be sized before create_Crawler_Statistics_Report fills it.
        ''' </summary>
        Private Sub generate_HKB_Report_Google_ByName()
            ' The client script manager and runtime type are kept for GetWebResourceUrl, which
            ' looks up the embedded slider image in the assembly of the runtime type, so a
            ' subclass in another assembly would send the lookup there.
            Dim cs As System.Web.UI.ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType()
            Dim result As Integer
            Dim serverName As String = HttpContext.Current.Request.Url.Host.ToLower
            Dim todaysDate As Date
            ' The yyyy-MM-dd text is converted back to Date implicitly, which leaves midnight of
            ' the server's current date.
            todaysDate = Date.Now.ToString("yyyy-MM-dd")

            Dim rpt As HKB_Crawler_Report_Statistics_Google
            Dim rptData() As structure_CrawlerStatisitcs_Google

            rpt = New HKB_Crawler_Report_Statistics_Google
            ' The count has to come before the fill, since it sizes the array that
            ' create_Crawler_Statistics_Report writes into.
            Dim nRows As Integer = rpt.get_Report_Count()
            ' ReDim takes an upper bound, not a length, so a count of 4 allocates indices 0 to 4,
            ' five elements, while the loop below reads only 0 to 3.
            ReDim rptData(nRows)
            result = rpt.create_Crawler_Statistics_Report(rptData, nRows)

            Dim tbl_Wrapper As Table

            Dim panel_cell_Container As Panel = Nothing
            Dim lb_GoogleSearchName As Label
            Dim lb_lnk_Top_Bottom_Wrapper_Data_Container As Label

            Dim hy_Bot_NameVersion As HyperLink
            Dim ic_Expand_Collapse As Image

            ' With a count of 0 the body never runs and nothing is added to the container. The
            ' index r suffixes every client id in a folder, so folder r's header cells, slider
            ' label and panel all share one number.
            For r As Integer = 0 To nRows - 1
                ' A fresh wrapper table per record keeps each bot's folder separate inside the
                ' shared container cell.
                tbl_Wrapper = New Table
                With tbl_Wrapper
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                ' td_CR_SBN_GOOGLE_Report_Container is not created in this method and must already
                ' be assigned when it runs. Each record's table is appended after whatever the
                ' cell holds, so folders appear in record order.
                td_CR_SBN_GOOGLE_Report_Container.Controls.Add(tbl_Wrapper)
                'this tow is the boring searched name
                'id = td_CR_SBN_GOOGLE_Folder_Header_Left_ + r.toString ==> td_CR_SBN_GOOGLE_Folder_Header_Left_18
                Dim tr_HelpLink As TableRow = New TableRow
                tbl_Wrapper.Controls.Add(tr_HelpLink)
                Dim td_Col_Left_SeachedName As TableCell = New TableCell
                With td_Col_Left_SeachedName
                    ' Setting the id through Attributes rather than the ID property renders it
                    ' exactly as written, with no naming-container prefix, so client script can
                    ' rebuild the same string from r alone.
                    .Attributes.Add("id", "td_CR_SBN_GOOGLE_Folder_Header_Left_" + r.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "30%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tr_HelpLink.Controls.Add(td_Col_Left_SeachedName)
                lb_lnk_Top_Bottom_Wrapper_Data_Container = New Label
                With lb_lnk_Top_Bottom_Wrapper_Data_Container
                    ' Combining Me.ID with r gives each folder's title label a distinct server ID
                    ' within this control.
                    .ID = Me.ID + "_lbl_CR_SBN_FolderName_Google_Field_" + r.ToString
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                    ' Label text is written out as markup, so the bot name is HTML-encoded before
                    ' it is shown.
                    .Text = HttpUtility.HtmlEncode(rptData(r).Bot_NameVersion)
                    ' The panel and slider ids passed here must match the id attributes given to
                    ' the slider label and the folder panel below, because the client function
                    ' finds both elements by them. The expand image repeats this handler, so
                    ' clicking either one toggles the same folder.
                    .Attributes.Add("onclick", "expand_CS_SBN_Google_FolderContainer('_panel_CR_SBN_GOOGLE_Folder_Container_" + r.ToString() + "', '_lbl_CR_SBN_GOOGLE_Slider_Field_" + r.ToString() + "', " + r.ToString + ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                td_Col_Left_SeachedName.Controls.Add(lb_lnk_Top_Bottom_Wrapper_Data_Container)
                Dim td_Col_Center_Field_Data_Container As TableCell = New TableCell
                With td_Col_Center_Field_Data_Container
                    .Attributes.Add("id", "td_CR_SBN_GOOGLE_Folder_Header_Center_" + r.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "55%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tr_HelpLink.Controls.Add(td_Col_Center_Field_Data_Container)
                hy_Bot_NameVersion = New HyperLink
                With hy_Bot_NameVersion
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .NavigateUrl = rptData(r).Bot_HelpUrl
                    .Text = rptData(r).Bot_HelpUrl
                    .ToolTip = "Click to learn more about this crawler"
                End With
                td_Col_Center_Field_Data_Container.Controls.Add(hy_Bot_NameVersion)

                Dim td_Col_Right_LinkToggle As TableCell = New TableCell
                With td_Col_Right_LinkToggle
                    .Attributes.Add("id", "td_CR_SBN_GOOGLE_Folder_Header_Right_" + r.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "15%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tr_HelpLink.Controls.Add(td_Col_Right_LinkToggle)
                'expand text
                lb_GoogleSearchName = New Label
                With lb_GoogleSearchName
                    ' This id must stay in step with the second argument passed by the title and
                    ' image onclick handlers.
                    .Attributes.Add("id", "_lbl_CR_SBN_GOOGLE_Slider_Field_" + r.ToString)
                    .CssClass = "_expandText"
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' The "Open" text matches the folder's starting state, since the panel below
                    ' renders hidden.
                    .Text = "Open"
                End With
                td_Col_Right_LinkToggle.Controls.Add(lb_GoogleSearchName)
                'expand image
                ic_Expand_Collapse = New Image
                With ic_Expand_Collapse
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                    ' The slider image comes from an embedded resource, so
                    ' HKB_Project.slide_Down.png must be embedded in the assembly of the runtime
                    ' type with a matching WebResource declaration.
                    .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.slide_Down.png")
                    .Attributes.Add("onclick", "expand_CS_SBN_Google_FolderContainer('_panel_CR_SBN_GOOGLE_Folder_Container_" + r.ToString() + "', '_lbl_CR_SBN_GOOGLE_Slider_Field_" + r.ToString() + "', " + r.ToString + ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                td_Col_Right_LinkToggle.Controls.Add(ic_Expand_Collapse)
                ' A 5px black bar row separates the folder header from the folder body.
                Dim tr_Google_FolderHeader_Bar As TableRow = New TableRow
                tbl_Wrapper.Controls.Add(tr_Google_FolderHeader_Bar)
                Dim td_GoogleFolder_Container As TableCell = New TableCell
                With td_GoogleFolder_Container
                    ' Spanning three columns lets the bar run under all three header cells.
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                End With
                tr_Google_FolderHeader_Bar.Controls.Add(td_GoogleFolder_Container)
                ' The third row carries the hidden panel that holds this record's visit tables.
                Dim tr_Google_ContainerPanel As TableRow = New TableRow
                tbl_Wrapper.Controls.Add(tr_Google_ContainerPanel)
                Dim td_ContainerPanel_BottomBar As TableCell = New TableCell
                With td_ContainerPanel_BottomBar
                    ' Like the bar, this cell spans all three header columns so the panel sits
                    ' under the whole header.
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                    .VerticalAlign = VerticalAlign.Top
                End With
                tr_Google_ContainerPanel.Controls.Add(td_ContainerPanel_BottomBar)
                panel_cell_Container = New Panel
                With panel_cell_Container
                    ' This id must stay in step with the first argument passed by the onclick
                    ' handlers, since the client function finds the panel by it.
                    .Attributes.Add("id", "_panel_CR_SBN_GOOGLE_Folder_Container_" + r.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    ' Folders render closed, and only the client toggle shows them.
                    .Style.Add(HtmlTextWriterStyle.Display, "none")
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                End With
                td_ContainerPanel_BottomBar.Controls.Add(panel_cell_Container)
                'If the record has no data (no crawler visits) simple show an error message in the view panel
                If IsNothing(rptData(r).Bot_VisitData) Then
                    Dim tbl_GoogleWrapper As Table = New Table
                    With tbl_GoogleWrapper
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    panel_cell_Container.Controls.Add(tbl_GoogleWrapper)
                    Dim tr_GoogleField_Display As TableRow = New TableRow
                    tbl_GoogleWrapper.Controls.Add(tr_GoogleField_Display)
                    Dim td_GoogleField_Display As TableCell = New TableCell
                    With td_GoogleField_Display
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                    End With
                    tr_GoogleField_Display.Controls.Add(td_GoogleField_Display)
                    Dim lb_GoogleField As Label = New Label
                    With lb_GoogleField
                        .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Text = "No records have been recorded yet"
                    End With
                    td_GoogleField_Display.Controls.Add(lb_GoogleField)
                ElseIf Not IsNothing(rptData(r).Bot_VisitData) Then
                    For c As Integer = 0 To rptData(r).Bot_VisitData.Length - 1
                        ' Visits whose page count is exactly zero are skipped, so a record whose
                        ' visits all have zero counts ends up with an empty panel.
                        If rptData(r).Bot_VisitData(c).PageCount <> 0 Then
                            ' Each counted visit gets its own table inside the bot's panel: a link
                            ' row with the page count, then a raw-data row.
                            Dim tbl_GoogleWrapper As Table = New Table
                            With tbl_GoogleWrapper
                                .CellSpacing = 0
                                .CellPadding = 0
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                .Attributes.Add("border", "0")
                            End With
                            panel_cell_Container.Controls.Add(tbl_GoogleWrapper)
                            Dim tr_GoogleLink_DisplayWrapper As TableRow = New TableRow
                            tbl_GoogleWrapper.Controls.Add(tr_GoogleLink_DisplayWrapper)
                            Dim td_GoogleLink_Display As TableCell = New TableCell
                            With td_GoogleLink_Display
                                ' Spanning two columns makes this cell plus the count cell cover
                                ' the three columns that the raw-data row below spans.
                                .ColumnSpan = 2
                                .Style.Add(HtmlTextWriterStyle.Width, "90%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                            End With
                            tr_GoogleLink_DisplayWrapper.Controls.Add(td_GoogleLink_Display)
                            Dim hy_GoogleLinkName As HyperLink = New HyperLink
                            With hy_GoogleLinkName
                                .CssClass = CssStyle_PageLinks
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                .NavigateUrl = rptData(r).Bot_VisitData(c).LandingPage
                                .Text = HttpUtility.HtmlEncode(rptData(r).Bot_VisitData(c).LandingPage)
                                ' The landing page opens in a new browser window or tab.
                                .Target = "_blank"
                            End With
                            td_GoogleLink_Display.Controls.Add(hy_GoogleLinkName)
                            Dim td_PageCount_Display As TableCell = New TableCell
                            With td_PageCount_Display
                                .CssClass = CssStyle_Text
                                .Style.Add(HtmlTextWriterStyle.Width, "10%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                                ' BackgroundColor is added twice in this block, and the later Add
                                ' replaces Black with rgb(50,50,50), so the count cell matches the
                                ' link cell beside it.
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                                ' The #,### format groups thousands, so a count of 12345 shows as
                                ' 12,345. Zero counts were filtered out above, so only negative
                                ' counts reach the Else and show 0.
                                If rptData(r).Bot_VisitData(c).PageCount > 0 Then
                                    .Text = String.Format("{0:#,###}", rptData(r).Bot_VisitData(c).PageCount)
                                Else
                                    .Text = "0"
                                End If
                            End With
                            tr_GoogleLink_DisplayWrapper.Controls.Add(td_PageCount_Display)
                            Dim tr_Crawler_RawData_Container_Bar As TableRow = New TableRow
                            tbl_GoogleWrapper.Controls.Add(tr_Crawler_RawData_Container_Bar)
                            Dim td_Crawler_RawData_Collection_Bar As TableCell = New TableCell
                            With td_Crawler_RawData_Collection_Bar
                                .CssClass = CssStyle_Text
                                .ColumnSpan = 3
                                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                                .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.Padding, "8px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                ' TableCell.Text is written out as raw markup, so each record
                                ' field is HTML-encoded before it is joined in. The cell shows the
                                ' bot name in orange, then in brackets the visit date and time,
                                ' the source address in parentheses and the frequency, followed by
                                ' a line break and the raw data in white.
                                .Text = "<span style=""color: DarkOrange;"">" + HttpUtility.HtmlEncode(rptData(r).Bot_NameVersion) + "</span>" + " " + "[<span style=""color: " + Text_FontColor + ";"" >" + HttpUtility.HtmlEncode(rptData(r).Bot_VisitData(c).VisitDate) + ": " + HttpUtility.HtmlEncode(rptData(r).Bot_VisitData(c).VisitTime) + "</span>, (" + HttpUtility.HtmlEncode(rptData(r).Bot_VisitData(c).SourceIPAddress) + "), <span style=""color: DarkOrange;"">" + HttpUtility.HtmlEncode(rptData(r).Bot_Frequency) + " </span>]<br /> <span style=""color: white;"">" + HttpUtility.HtmlEncode(rptData(r).Bot_VisitData(c).RawData) + "</span>"
                            End With
                            tr_Crawler_RawData_Container_Bar.Controls.Add(td_Crawler_RawData_Collection_Bar)
                        End If
                    Next
                End If
            Next
            ' Clears the reference to the report object once all folders are built.
            rpt = Nothing

        End Sub
#End Region
#Region " * * * Yahoo By Name - Report Module * * * "
        ''' <summary>
        ''' Builds the outer frame for the Yahoo report: a fixed-height scrolling panel holding a
        ''' header row with the title and help icon, and a body cell stored in
        ''' td_CR_SBN_YAHOO_Report_Container. It adds no record rows itself, so any code that fills
        ''' that cell has to run after this method.
        ''' </summary>
        Private Sub module_HKB_Report_Yahoo_ByName()
            Dim cs As System.Web.UI.ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType()
            Dim serverName As String = HttpContext.Current.Request.Url.Host.ToLower
            '-----------------------------------------------------------
            '   Declare all variables for Yahoo Crawlers module
            '-----------------------------------------------------------

            Dim todaysDate As Date
            Dim utcNow As DateTime = DateTime.Now
            ' Round-tripping through yyyy-MM-dd and converting back implicitly drops the time
            ' part, leaving midnight of the current server date.
            todaysDate = utcNow.ToString("yyyy-MM-dd")

            ' The panel is kept in a field, so other code in the class can reach it after this
            ' method returns.
            panel_CrawlerReport_Yahoo_ByName = New Panel
            With panel_CrawlerReport_Yahoo_ByName
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                ' With a fixed 800px height, longer report content scrolls vertically inside the
                ' panel instead of stretching the page.
                .ScrollBars = ScrollBars.Vertical
                .Visible = True
            End With
            ' td_HKB_Report_Container_Data_Container must be assigned before this runs. The panel
            ' is appended after whatever that cell already holds, so call order decides where the
            ' Yahoo report appears.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_Yahoo_ByName)

            Dim tbl_Yahoo_ReportWrapper As Table = New Table
            With tbl_Yahoo_ReportWrapper
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            panel_CrawlerReport_Yahoo_ByName.Controls.Add(tbl_Yahoo_ReportWrapper)

            '---------------------------------------------------------------------------------
            '   Create Header Image (top part of graph)
            '   Yahoo Crawlers
            '       Top of Panel
            '---------------------------------------------------------------------------------
            Dim tr_Yahoo_Report_HeaderBar As TableRow = New TableRow
            tbl_Yahoo_ReportWrapper.Controls.Add(tr_Yahoo_Report_HeaderBar)
            Dim td_Yahoo_ReportHeaderTitle_Container As TableCell = New TableCell
            With td_Yahoo_ReportHeaderTitle_Container
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr_Yahoo_Report_HeaderBar.Controls.Add(td_Yahoo_ReportHeaderTitle_Container)
            ' The header row has a single cell, which holds the title label followed by the help
            ' icon, so the icon sits just right of the title text.
            Dim lb_Yahoo_Report_HeaderTitle As Label = New Label
            With lb_Yahoo_Report_HeaderTitle
                .CssClass = CssStyle_LabelText
                .Text = "Yahoo Registered Crawlers - Page Statisitics by Visit"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            td_Yahoo_ReportHeaderTitle_Container.Controls.Add(lb_Yahoo_Report_HeaderTitle)
            '---------------------------------------------------------------------------------
            '   Create Help Icon
            '---------------------------------------------------------------------------------
            Dim ib_HelpPanel_ToggleAction As Image = New Image
            With ib_HelpPanel_ToggleAction
                ' Prefixing Me.ID with a Yahoo-specific suffix keeps this icon's server ID apart
                ' from the other help icons the control adds to the same naming container.
                .ID = Me.ID + "_Crawlers_Report_Statistics_Yahoo_HelpIcon"
                ' The help image is looked up in the assembly of the runtime type, like the slider
                ' image in the Google builder.
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            td_Yahoo_ReportHeaderTitle_Container.Controls.Add(ib_HelpPanel_ToggleAction)
            '---------------------------------------------------------------------------------
            '   Create Table Row # 2 [Report Body]
            '---------------------------------------------------------------------------------
            Dim tr_Yahoo_Report_Body As TableRow = New TableRow
            ' The second row holds the report body, beneath the header.
            tbl_Yahoo_ReportWrapper.Controls.Add(tr_Yahoo_Report_Body)
            ' The cell is assigned to a field rather than a local, so later code can append record
            ' tables to it. No ColumnSpan is needed, because the header row above also has only
            ' one cell.
            td_CR_SBN_YAHOO_Report_Container = New TableCell
            With td_CR_SBN_YAHOO_Report_Container
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            tr_Yahoo_Report_Body.Controls.Add(td_CR_SBN_YAHOO_Report_Container)


        End Sub

#End Region
#End Region

    End Class
End Namespace
