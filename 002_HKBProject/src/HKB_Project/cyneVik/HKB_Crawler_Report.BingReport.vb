' Builds the crawler statistics report as nested ASP.NET Web controls, producing it in server code
' rather than from markup. The Bing routine asks HKB_Crawler_Report_Statistics_Bing for a record
' count, fills an array of crawler records sized from that count, and then gives each crawler a
' header table inside td_CR_SBN_BING_Report_Container. Each header table holds a name, a help
' link, an expander, and a hidden panel of visit rows. The client function
' expand_CS_SBN_Bing_FolderContainer finds that panel and its "Open" label by ids derived from the
' loop index, so those id strings must stay in step. The Google routine builds a scrolling panel
' with a title row and an empty report cell, and keeps both in class fields. Both routines append
' into container cells held in fields, so those fields must be set before either runs.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik

Partial Public Class HKB_Crawler_Report

    Inherits WebControl


    '******************************************************************************************


    '******************************************************************************************
    '*                       GOOGLE REPORT CONTROLS
    '******************************************************************************************



    Private Sub generate_HKB_Report_Bing_ByName()
        ' Used only to resolve the URL of the embedded arrow image for each crawler header.
        Dim script_manager As ClientScriptManager = Page.ClientScript
        Dim hkb_rptstat_bing As HKB_Crawler_Report_Statistics_Bing
        Dim arr_crawlers() As structure_CrawlerStatisitcs_Bing
        Dim total_SBN_Records, i, rpt_Result, p As Integer
        Dim hostHKB As String
        ' GetWebResourceUrl looks up embedded resources in this type's assembly, so the image name
        ' passed later must be embedded there.
        Dim thisType As Type = Me.GetType()

        'Get the host name
        hostHKB = HttpContext.Current.Request.Url.Host().ToLower()

        'Grab today's date
        Dim date_start As Date = Date.Now.ToString("yyyy-MM-dd")

        'Go get the total number of records - All AppIDs
        hkb_rptstat_bing = New HKB_Crawler_Report_Statistics_Bing

        ' The count fixes the array size. ReDim takes an upper bound, so a count of 3 gives slots
        ' 0 to 3, and the loop below reads slots 0 to 2. A count of 0 or less builds no header
        ' tables at all.
        total_SBN_Records = hkb_rptstat_bing.get_Report_Count()

        'Resize the statistical structure
        ReDim arr_crawlers(total_SBN_Records)

        'Get the report
        rpt_Result = hkb_rptstat_bing.create_Crawler_Statistics_Report(arr_crawlers, total_SBN_Records)

        '******************************************************************************************
        '*                             CONTROL DECLARATIONS
        '*
        '*                             1). <td>
        '*                             2).          <asp:Panel> 
        '*                             3).                           <table>
        '*                             4).                                        <tr>
        '*                             5).                                                 <td
        '*                             6).                                                       <asp:HyperLink>  ----> Link back the summary
        '******************************************************************************************
        Dim panel_CR_SBN_Bing_Folder_Container As Panel = Nothing
        ' Holds the cell spanning the header's three columns that carries the collapsible panel.
        ' It is replaced on every pass of the loop.
        Dim container_SBN_Bing_Field_Reports As TableCell
        ' The three rows of each crawler's header table, in order: the name/link/expander row, the
        ' black divider, and the row holding the panel.
        Dim row_CrawlerSBN_Report_Holder, row_CR_SBN_BING_Field_Holder, row_CR_SBN_BING_Field_Divider As TableRow
        Dim folder_CR_SBN_BING_Field_Header_Table As Table
        ' The three widths are 30%, 55% and 15%, which together fill the 625px table. The colspan
        ' of 3 used further down depends on there being exactly these three cells.
        Dim cell_CR_SBN_BING_Field_Left, cell_CR_SBN_BING_Field_Center, cell_CR_SBN_BING_Field_Right As TableCell
        '*******************************************************************************************
        '*                       SBN FOLDER - DATA RECORDS and CONTROLS
        Dim folder_CrawlerStatistics_SBN_DataReport, folder_CrawlerStatistics_SBN_VisitReport As Table
        ' Per-visit rows: a landing-page row with its view count, then a detail row. The
        ' placeholder branch uses only row_VisitNames.
        Dim row_VisitNames, row_VisitPageName, row_VisitIPAddress As TableRow
        ' Reused on every visit iteration. Each New replaces the previous reference after that
        ' cell has been attached to its row.
        Dim cell_SBN_VisitName, cell_SBN_VisitPageName, cell_SBN_VisitPageViews, cell_SBN_VisitIPAddress As TableCell

        '********************************************************************************************
        '* O TABLE: Now go ahead and implement the table if necessary for the report
        '********************************************************************************************
        For i = 0 To total_SBN_Records - 1

            ' One header table is built for every crawler index. It is appended to
            ' td_CR_SBN_BING_Report_Container, which must already be assigned, so crawlers render
            ' top to bottom in array order.
            folder_CR_SBN_BING_Field_Header_Table = New Table
            With folder_CR_SBN_BING_Field_Header_Table
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With

            '******************************************************************************************
            'CONTROL IMPLEMENTATION - P TABLE
            td_CR_SBN_BING_Report_Container.Controls.Add(folder_CR_SBN_BING_Field_Header_Table)

            ' This is the first row, and it holds the three header cells added below.
            row_CR_SBN_BING_Field_Holder = New TableRow
            folder_CR_SBN_BING_Field_Header_Table.Controls.Add(row_CR_SBN_BING_Field_Holder)

            'Instantiate the NAME CELL
            cell_CR_SBN_BING_Field_Left = New TableCell
            With cell_CR_SBN_BING_Field_Left
                ' The index suffix keeps each crawler's header cells distinct on the page.
                .Attributes.Add("id", "td_CR_SBN_BING_Folder_Header_Left_" & i.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
            End With
            row_CR_SBN_BING_Field_Holder.Controls.Add(cell_CR_SBN_BING_Field_Left)

            'Go ahead and implement the Name label here!!!********************************
            Dim lbl_CR_SBN_FolderNameField As Label = New Label
            With lbl_CR_SBN_FolderNameField
                ' The server ID is prefixed with this control's ID and suffixed with the index, so
                ' two crawlers or two report controls never share a label ID.
                .ID = Me.ID & "_lbl_CR_SBN_FolderName_Bing_Field_" & i.ToString
                .CssClass = CssStyle_PageLinks
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                ' Label text is written into the page as markup, so the bot name is HTML-encoded
                ' to show characters such as < literally.
                .Text = HttpUtility.HtmlEncode(arr_crawlers(i).Bot_NameVersion)
                ' The first argument must match the panel id set further down, and the second must
                ' match the "Open" label's id. Both carry the same index i, which is also passed
                ' as the third argument.
                .Attributes.Add("onclick", "expand_CS_SBN_Bing_FolderContainer('_panel_CR_SBN_BING_Folder_Container_" & i.ToString & "', '_lbl_CR_SBN_BING_Slider_Field_" & i.ToString & "', " & i.ToString & ");")
                .ToolTip = "Click to show or hide these records"
            End With
            ' Clicking the name toggles this crawler's panel, because of the onclick wired just
            ' above.
            cell_CR_SBN_BING_Field_Left.Controls.Add(lbl_CR_SBN_FolderNameField)


            'Implement the CENTER cell that holds the hyperlink for help
            cell_CR_SBN_BING_Field_Center = New TableCell
            ' The middle cell takes 55% of the row and holds the crawler's help link.
            With cell_CR_SBN_BING_Field_Center
                .Attributes.Add("id", "td_CR_SBN_BING_Folder_Header_Center_" & i.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "55%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
            End With
            row_CR_SBN_BING_Field_Holder.Controls.Add(cell_CR_SBN_BING_Field_Center)

            Dim cell_CR_SBN_Bing_HelpUrl As HyperLink = New HyperLink
            With cell_CR_SBN_Bing_HelpUrl
                .CssClass = CssStyle_PageLinks
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                ' The destination uses the record's URL as given, while the visible text is its
                ' encoded form. A Nothing or empty Bot_HelpUrl simply yields a link with no target
                ' or text.
                .NavigateUrl = arr_crawlers(i).Bot_HelpUrl
                .Text = HttpUtility.HtmlEncode(arr_crawlers(i).Bot_HelpUrl)
                .ToolTip = "Click to learn more about this crawler"
            End With
            cell_CR_SBN_BING_Field_Center.Controls.Add(cell_CR_SBN_Bing_HelpUrl)


            '***********************************************************************************
            cell_CR_SBN_BING_Field_Right = New TableCell
            ' The right-hand cell takes 15% and is right-aligned, so the "Open" text and the arrow
            ' sit at the row's edge.
            With cell_CR_SBN_BING_Field_Right
                .Attributes.Add("id", "td_CR_SBN_BING_Folder_Header_Right_" & i.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "15%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
            End With
            row_CR_SBN_BING_Field_Holder.Controls.Add(cell_CR_SBN_BING_Field_Right)

            Dim lbl_CR_SBN_BING_Slider_Field As Label = New Label
            With lbl_CR_SBN_BING_Slider_Field
                ' The raw id attribute makes the rendered id exactly this string, which is what
                ' the onclick handlers pass as their second argument.
                .Attributes.Add("id", "_lbl_CR_SBN_BING_Slider_Field_" & i.ToString)
                .CssClass = "_expandText"
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                ' Starts as "Open" because the panel below starts hidden.
                .Text = "Open"
            End With

            cell_CR_SBN_BING_Field_Right.Controls.Add(lbl_CR_SBN_BING_Slider_Field)

            'Creates the arrow to the edge of the cell
            Dim navImage As New Image()
            With navImage
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                ' The arrow image comes from the assembly's embedded resources rather than from a
                ' file path.
                .ImageUrl = script_manager.GetWebResourceUrl(thisType, "HKB_Project.slide_Down.png")
                ' Same handler and arguments as the name label, so clicking either the name or the
                ' arrow toggles the same panel.
                .Attributes.Add("onclick", "expand_CS_SBN_Bing_FolderContainer('_panel_CR_SBN_BING_Folder_Container_" & i.ToString & "', '_lbl_CR_SBN_BING_Slider_Field_" & i.ToString & "', " & i.ToString & ");")
                .ToolTip = "Click to show or hide these records"
            End With
            cell_CR_SBN_BING_Field_Right.Controls.Add(navImage)


            '******************************************************************************************
            row_CR_SBN_BING_Field_Divider = New TableRow
            ' The second row is a thin black separator between the header row and the collapsible
            ' content.
            folder_CR_SBN_BING_Field_Header_Table.Controls.Add(row_CR_SBN_BING_Field_Divider)

            Dim cell_CR_SBN_BING_Field_Divider As TableCell = New TableCell
            With cell_CR_SBN_BING_Field_Divider
                ' Spanning 3 columns stretches the divider under all three header cells.
                .ColumnSpan = 3
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
            End With
            row_CR_SBN_BING_Field_Divider.Controls.Add(cell_CR_SBN_BING_Field_Divider)

            ' The third row holds the collapsible panel for this crawler.
            row_CrawlerSBN_Report_Holder = New TableRow
            folder_CR_SBN_BING_Field_Header_Table.Controls.Add(row_CrawlerSBN_Report_Holder)

            container_SBN_Bing_Field_Reports = New TableCell
            With container_SBN_Bing_Field_Reports
                ' Again spans the three header columns, so the panel gets the full 625px width.
                .ColumnSpan = 3
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            row_CrawlerSBN_Report_Holder.Controls.Add(container_SBN_Bing_Field_Reports)

            'Now add the folder panel to the Crawler Folder Container Cell
            panel_CR_SBN_Bing_Folder_Container = New Panel
            With panel_CR_SBN_Bing_Folder_Container
                ' The panel's raw id must equal the first argument built in both onclick handlers,
                ' because that is how the client script finds it.
                .Attributes.Add("id", "_panel_CR_SBN_BING_Folder_Container_" & i.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                ' Hidden when first rendered, and shown only when the client function toggles it.
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
            End With
            ' Every crawler gets a panel, whether or not it has visit data. Only the panel's
            ' contents depend on the branch below.
            container_SBN_Bing_Field_Reports.Controls.Add(panel_CR_SBN_Bing_Folder_Container)

            'if there currently no records stored for this report, create a place holder for the report
            If arr_crawlers(i).Bot_VisitData Is Nothing Then

                'Implement the $ TABLE that will hold the Bing SBN patterns
                folder_CrawlerStatistics_SBN_DataReport = New Table
                ' Placeholder path: one single-cell table carrying a notice in place of visit
                ' rows.
                With folder_CrawlerStatistics_SBN_DataReport
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With

                '******************************************************************************************
                'CONTROL IMPLEMENTATION - $ TABLE
                panel_CR_SBN_Bing_Folder_Container.Controls.Add(folder_CrawlerStatistics_SBN_DataReport)

                '******************************************************************************************
                'CONTROL IMPLEMENTATION - @ TABLEROW for the NAME header
                'Implement the header
                row_VisitNames = New TableRow
                ' A single row with one full-width cell holds the notice.
                folder_CrawlerStatistics_SBN_DataReport.Controls.Add(row_VisitNames)

                'Implement the header Cell for the NAME
                cell_SBN_VisitName = New TableCell
                With cell_SBN_VisitName
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                End With
                row_VisitNames.Controls.Add(cell_SBN_VisitName)

                'Notify that there are no records for this bot yet
                Dim lbl_SBN_BOT_Name As Label = New Label()
                ' A non-Nothing Bot_VisitData array that is empty, or holds only zero-count
                ' entries, takes the other branch and leaves the panel empty with no notice.
                With lbl_SBN_BOT_Name
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "No records have been recorded yet"
                End With
                cell_SBN_VisitName.Controls.Add(lbl_SBN_BOT_Name)

            Else
                '*******************************************************************************************************************************************
                '*
                '* YES - FILL DATA
                '*
                '* NOW IMPLEMENT THE TABLE - $ TABLE to contain all of the visited data RECORDS for a specific registered Bot
                '*

                '*******************************************************************************************
                '* LOOP THROUGH EACH VISIT RECORD AND CREATE A BOT_VISITDATA NAME TO IMPLEMENT ($ TABLE)
                '******************************************************************************************
                For p = 0 To arr_crawlers(i).Bot_VisitData.Length - 1
                    ' Entries whose PageCount is exactly 0 are skipped. A Nothing array
                    ' takes the placeholder branch above instead.
                    If Not arr_crawlers(i).Bot_VisitData(p).PageCount = 0 Then
                        '******************************************************************************************************************************************
                        'Implement the $ TABLE that will hold the Bing SBN patterns
                        folder_CrawlerStatistics_SBN_VisitReport = New Table
                        ' A separate two-row table is built for every visit that is shown, and
                        ' each is appended to the same panel, so visits appear in array order.
                        With folder_CrawlerStatistics_SBN_VisitReport
                            .CellSpacing = 0
                            .CellPadding = 0
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Attributes.Add("border", "0")
                        End With

                        '******************************************************************************************
                        'CONTROL IMPLEMENTATION - $ TABLE
                        panel_CR_SBN_Bing_Folder_Container.Controls.Add(folder_CrawlerStatistics_SBN_VisitReport)

                        '******************************************************************************************
                        row_VisitPageName = New TableRow
                        ' The first row holds the landing-page link and the view count.
                        folder_CrawlerStatistics_SBN_VisitReport.Controls.Add(row_VisitPageName)
                        '******************************************************************************************
                        'NEED TO DRAW THE LANDINGPAGE FIRST
                        cell_SBN_VisitPageName = New TableCell
                        With cell_SBN_VisitPageName
                            ' A colspan of 2 plus the one count cell makes three columns, which
                            ' lines up with the 3-column detail cell in the next row.
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")
                            .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                        End With
                        row_VisitPageName.Controls.Add(cell_SBN_VisitPageName)

                        'Create the HYPERLINK for the page
                        Dim lnkControl As HyperLink = New HyperLink
                        With lnkControl
                            .CssClass = CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            ' The link goes to the recorded landing page, with its encoded text as
                            ' the label.
                            .NavigateUrl = arr_crawlers(i).Bot_VisitData(p).LandingPage
                            .Text = HttpUtility.HtmlEncode(arr_crawlers(i).Bot_VisitData(p).LandingPage)
                            ' The link opens in a new browser window or tab, so the report page
                            ' stays open.
                            .Target = "_blank"
                        End With
                        cell_SBN_VisitPageName.Controls.Add(lnkControl)


                        '******************************************************************************************
                        'IMPLEMENT THE CELL
                        cell_SBN_VisitPageViews = New TableCell
                        ' The count cell takes the remaining 10% beside the 90% landing-page cell.
                        With cell_SBN_VisitPageViews
                            .CssClass = CssStyle_Text
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")
                            .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            ' A second entry for the same style key replaces the earlier "Black",
                            ' so the cell renders with rgb(50,50,50).
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                            ' Zero counts never reach here because they are filtered out above. A
                            ' count of 1234 formats as "1,234" and 7 as "7". A negative count
                            ' falls to the Else branch and shows "0".
                            If arr_crawlers(i).Bot_VisitData(p).PageCount > 0 Then
                                .Text = String.Format("{0:#,###}", arr_crawlers(i).Bot_VisitData(p).PageCount)
                            Else
                                .Text = "0"
                            End If
                        End With
                        row_VisitPageName.Controls.Add(cell_SBN_VisitPageViews)

                        'Add the raw data to the control
                        '******************************************************************************************
                        row_VisitIPAddress = New TableRow
                        ' The second row holds one combined detail line for the visit.
                        folder_CrawlerStatistics_SBN_VisitReport.Controls.Add(row_VisitIPAddress)
                        '******************************************************************************************
                        cell_SBN_VisitIPAddress = New TableCell
                        With cell_SBN_VisitIPAddress
                            .CssClass = CssStyle_Text
                            ' Spans all three columns of the row above.
                            .ColumnSpan = 3
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.Padding, "8px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

                            ' Cell text is emitted as markup, so the spans render as HTML while
                            ' each record field is encoded. The result reads as: name [date: time,
                            ' (ip), frequency] and then the raw data on a new line.
                            .Text = "<span style=""color: DarkOrange;"">" & HttpUtility.HtmlEncode(arr_crawlers(i).Bot_NameVersion) & _
                                        "</span> [<span style=""color: " & Text_FontColor & ";"" >" & _
                                        HttpUtility.HtmlEncode(arr_crawlers(i).Bot_VisitData(p).VisitDate) & ": " & HttpUtility.HtmlEncode(arr_crawlers(i).Bot_VisitData(p).VisitTime) & "</span>, " & _
                                        "(" & HttpUtility.HtmlEncode(arr_crawlers(i).Bot_VisitData(p).SourceIPAddress) & "), " & _
                                        "<span style=""color: DarkOrange;"">" & HttpUtility.HtmlEncode(arr_crawlers(i).Bot_Frequency) & " </span>]" & _
                                        "<br /> <span style=""color: white;"">" & HttpUtility.HtmlEncode(arr_crawlers(i).Bot_VisitData(p).RawData) & "</span>"

                        End With
                        ' Completes this visit's table before the loop moves to the next visit.
                        row_VisitIPAddress.Controls.Add(cell_SBN_VisitIPAddress)
                    End If
                Next
            End If
        Next

        ' Clears the local reference to the statistics object once the whole report has been
        ' built.
        hkb_rptstat_bing = Nothing

    End Sub

    ''' <summary>
    ''' Builds the Google report frame: a scrolling panel holding a table with a title row and an
    ''' empty report cell. Both the panel and the report cell are kept in fields, so later code can
    ''' reach them.
    ''' </summary>
    Private Sub module_HKB_Report_Google_ByName()
        Dim script_manager As ClientScriptManager = Page.ClientScript
        Dim thisType As Type = Me.GetType()
        Dim hostHKB As String

        'Get the host name
        hostHKB = HttpContext.Current.Request.Url.Host().ToLower()

        'Grab today's date
        Dim [when] As Date = Date.Now.ToString("yyyy-MM-dd")


        '******************************************************************************************
        '*                       GOOGLE CONTROL DECLARATIONS
        Dim table_GoogleCrawler_Header_Container As Table
        ' Reused for the single header cell.
        Dim tblCell As TableCell
        Dim lblControl As Label
        ' These are the title row and the row holding the report container cell.
        Dim tbl_TBL_Row_Crawlers, tbl_TBL_Row_Name_Row As TableRow

        '******************************************************************************************
        '*                       GOOGLE CONTROL IMPLEMENTAION
        'Create the instance for the panel
        panel_CrawlerReport_Google_ByName = New Panel
        ' The fixed 800px height combined with vertical scroll bars makes long content scroll
        ' inside the panel instead of stretching the page.
        With panel_CrawlerReport_Google_ByName
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = ScrollBars.Vertical
            ' Visible is set to True explicitly, so the panel renders regardless of any earlier
            ' setting.
            .Visible = True
        End With

        'Add the panel to the cell
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_Google_ByName)

        'Create the table that will contain all of the controls  - O TABLE
        table_GoogleCrawler_Header_Container = New Table
        ' The inner table sits at 625px inside the 650px panel, which leaves room for the vertical
        ' scroll bar.
        With table_GoogleCrawler_Header_Container
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            ' Background_Color is a class setting applied here, so the table's background follows
            ' that setting.
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        panel_CrawlerReport_Google_ByName.Controls.Add(table_GoogleCrawler_Header_Container)

        '*******************************************************************************************************
        'NOW ADD THE HEADER - 1x1 TABLEROW
        tbl_TBL_Row_Crawlers = New TableRow
        ' The first row holds one full-width cell for the title and the help icon.
        table_GoogleCrawler_Header_Container.Controls.Add(tbl_TBL_Row_Crawlers)
        tblCell = New TableCell
        With tblCell
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            ' Vertical middle alignment keeps the title text and the 26px help icon on one line.
            .VerticalAlign = VerticalAlign.Middle
        End With
        tbl_TBL_Row_Crawlers.Controls.Add(tblCell)

        ' The title label takes its look from CssStyle_LabelText, with bold weight and
        ' Text_FontColor added on top.
        lblControl = New Label
        With lblControl
            .CssClass = CssStyle_LabelText
            .Text = "Google Registered Crawlers - Page Statisitics by Visit"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

        End With
        tblCell.Controls.Add(lblControl)

        'Create the help question mark
        Dim crawler_Report_Statistics_Google_HelpIcon As Image
        ' The icon's ID is prefixed with this control's ID, so several report controls on one page
        ' get different icon IDs.
        crawler_Report_Statistics_Google_HelpIcon = New Image
        With crawler_Report_Statistics_Google_HelpIcon
            .ID = Me.ID & "_Crawlers_Report_Statistics_Google_HelpIcon"
            ' As with the Bing arrow, the icon is fetched as an embedded resource of this type's
            ' assembly.
            .ImageUrl = script_manager.GetWebResourceUrl(thisType, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        ' The icon sits in the same cell as the title, just after the label.
        tblCell.Controls.Add(crawler_Report_Statistics_Google_HelpIcon)

        '******************************************************************************************
        'PART 2: **********************************************************************************
        'Now insert the DETAIL ROW into the table
        tbl_TBL_Row_Name_Row = New TableRow
        ' The second row holds the cell into which Google report content is placed.
        table_GoogleCrawler_Header_Container.Controls.Add(tbl_TBL_Row_Name_Row)

        'Go ahead and implement the report container cell
        td_CR_SBN_GOOGLE_Report_Container = New TableCell
        ' The cell is assigned to a field rather than a local, so it stays reachable after this
        ' method returns. Nothing is added to it here.
        With td_CR_SBN_GOOGLE_Report_Container
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        ' Left empty, with top alignment, so any content added later starts at the top of the
        ' cell.
        tbl_TBL_Row_Name_Row.Controls.Add(td_CR_SBN_GOOGLE_Report_Container)

    End Sub


End Class

End Namespace
