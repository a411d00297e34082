' Builds the server-side control tree for two landing reports, each inside its own scrolling
' panel: a site click-through table and a seven day pay per click frame.
' module_HKB_Report_SiteClickThroughs lays out a panel, a header row and one spanning cell, and
' stores that cell in td_LJR_SCTS_Report_Container. generate_HKB_Report_SiteClickThroughs then
' fetches page records through IXROZA_Landings_SiteClickThroughs_Report. It appends one striped
' row table per record, followed by a totals table, into that same stored cell. Because the fill
' step reads the stored field, the layout method must run first on the same instance.
' module_HKB_Report_PayPerClick_7Day builds the matching frame for the pay per click report and
' keeps its spanning cell in td_LJR_PPCR_Report_Container.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Landing_Report
        Inherits WebControl

#Region "Objects"

        ''' <summary>
        ''' Spanning data cell of the pay per click frame; only module_HKB_Report_PayPerClick_7Day
        ''' sets it, so it stays Nothing until that method has run.
        ''' </summary>
        Private td_LJR_PPCR_Report_Container As TableCell
        ''' <summary>
        ''' Spanning data cell of the click-through report, set by
        ''' module_HKB_Report_SiteClickThroughs and filled by generate_HKB_Report_SiteClickThroughs;
        ''' while it is Nothing, the fill step throws a NullReferenceException at its first Controls
        ''' access.
        ''' </summary>
        Private td_LJR_SCTS_Report_Container As TableCell
        ''' <summary>
        ''' Outer scrolling panel of the click-through report, replaced by a new Panel each time its
        ''' layout method runs.
        ''' </summary>
        Private panel_Report_ClickThroughs As Panel
        ''' <summary>
        ''' Outer scrolling panel of the pay per click report, replaced by a new Panel each time
        ''' module_HKB_Report_PayPerClick_7Day runs.
        ''' </summary>
        Private panel_Report_LandingJournel_PayPerClicks As Panel

#End Region

#Region "Methods"

        ''' <summary>
        ''' Builds the empty frame of the click-through report: a panel, an outer table, a
        ''' two-column header, and a single data row whose one cell spans both columns. No data rows
        ''' are added here; the stored spanning cell is where generate_HKB_Report_SiteClickThroughs
        ''' writes them.
        ''' </summary>
        Private Sub module_HKB_Report_SiteClickThroughs()
            ' Page must already be set, so this only works once the control sits on a page; the
            ' script manager resolves the embedded help image URL below.
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            Dim uri_Host As String = Me.Context.Request.Url.Host.ToUpper

            ' The fixed 800px height with vertical scroll bars keeps a long list of records inside
            ' the panel instead of stretching the page.
            panel_Report_ClickThroughs = New Panel
            With panel_Report_ClickThroughs
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = ScrollBars.Vertical
                .Visible = True
            End With

            ' The panel joins the shared report data container; if the pay per click layout also
            ' runs, both panels sit in that container in the order the methods were called.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_Report_ClickThroughs)

            ' At 625px the table leaves 25px of the 650px panel width free beside it.
            Dim table_Clickthrough_report_container As New Table
            With table_Clickthrough_report_container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            panel_Report_ClickThroughs.Controls.Add(table_Clickthrough_report_container)

            '------------------------------------------------------------
            '	Report Table Header Row
            Dim table_row_Clickthrough_report_header As New TableRow
            table_Clickthrough_report_container.Controls.Add(table_row_Clickthrough_report_header)

            '--Page Link
            Dim table_cell_Clickthrough_report_header_PageLink As New TableCell
            With table_cell_Clickthrough_report_header_PageLink
                .ColumnSpan = 1

                ' The 90% and 10% split is repeated in every data row and the footer, so the
                ' header columns line up with the rows beneath.
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "90%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                .VerticalAlign = VerticalAlign.Middle
            End With
            table_row_Clickthrough_report_header.Controls.Add(table_cell_Clickthrough_report_header_PageLink)

            '----Page Link
            Dim label_Clickthrough_report_header_PageLink As New Label
            With label_Clickthrough_report_header_PageLink
                .CssClass = CssStyle_Text
                ' Label text is written without HTML encoding, so the two entities render as
                ' non-breaking spaces between the title and the help icon.
                .Text = "Site Click Through Rate&nbsp;&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            table_cell_Clickthrough_report_header_PageLink.Controls.Add(label_Clickthrough_report_header_PageLink)

            Dim image_Clickthrough_report_header_PageLink_HelpIcon As New Image
            With image_Clickthrough_report_header_PageLink_HelpIcon
                ' The icon ID is built from the control's own ID: for example, an ID of rpt gives
                ' rpt_Landing_ClickThrough_HelpIcon. With no ID set, only the suffix remains,
                ' because VB concatenation treats Nothing as an empty string.
                .ID = Me.ID & "_Landing_ClickThrough_HelpIcon"
                ' Resolves a URL for an image embedded in the assembly that holds this control's
                ' type; the name must match the embedded resource name exactly.
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            table_cell_Clickthrough_report_header_PageLink.Controls.Add(image_Clickthrough_report_header_PageLink_HelpIcon)

            '--Page View Count
            Dim table_cell_Clickthrough_report_header_PageViewCount As New TableCell
            With table_cell_Clickthrough_report_header_PageViewCount
                .ColumnSpan = 1

                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "regular")

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                .VerticalAlign = VerticalAlign.Middle
            End With
            table_row_Clickthrough_report_header.Controls.Add(table_cell_Clickthrough_report_header_PageViewCount)

            '----Page View Count
            Dim label_Clickthrough_report_header_PageViewCount As New Label
            With label_Clickthrough_report_header_PageViewCount
                .CssClass = CssStyle_Text
                .Text = "Count"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            table_cell_Clickthrough_report_header_PageViewCount.Controls.Add(label_Clickthrough_report_header_PageViewCount)

            '------------------------------------------------------------
            '	Report Table - Data Grid
            Dim table_row_Clickthrough_report_data_grid As New TableRow
            table_Clickthrough_report_container.Controls.Add(table_row_Clickthrough_report_data_grid)

            ' Kept in a field rather than a local so that generate_HKB_Report_SiteClickThroughs
            ' can append rows to it later; ColumnSpan 2 stretches it under both header cells.
            td_LJR_SCTS_Report_Container = New TableCell
            With td_LJR_SCTS_Report_Container
                .ColumnSpan = 2

                .Style.Add(HtmlTextWriterStyle.Width, "625px")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top
            End With
            table_row_Clickthrough_report_data_grid.Controls.Add(td_LJR_SCTS_Report_Container)
        End Sub

        ''' <summary>
        ''' Fills td_LJR_SCTS_Report_Container with one small table per page record and then a
        ''' closing totals table. It calls the report object twice: first for a count that sizes the
        ''' array, then to fill that array for the current host.
        ''' </summary>
        Private Sub generate_HKB_Report_SiteClickThroughs()
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType
            ' The request host, upper-cased, is passed to the fill call below along with the array
            ' and the count.
            Dim URL_Host As String = Me.Context.Request.Url.Host.ToUpper

            ' RowTwoBG paints even indexes, starting with the first row; RowOneBG paints odd
            ' indexes and both footer cells.
            Dim cssColor_RowOneBG = "rgb(44,44,44)"
            Dim cssColor_RowTwoBG = "rgb(0,0,0)"

            Dim cCount_LandingPages As Integer
            Dim Site_ClickThroughs_Report As New IXROZA_Landings_SiteClickThroughs_Report

            '------------------------------------------------------------
            '	Data Grabs
            Dim cStr_SiteClickThroughs_Total As Integer = 0

            ' The count sizes the array below; a VB array declared with bound n has n + 1 slots,
            ' numbered 0 through n.
            cCount_LandingPages = Site_ClickThroughs_Report.get_Report_Website_ClickThroughs_Count

            ' Example: a count of 3 gives a length of 4 and indexes 0 to 3, and the loop's Length
            ' - 2 bound draws indexes 0, 1 and 2. A count of 0 gives one slot, so the loop runs
            ' zero times and only the totals appear.
            Dim myPageArray(cCount_LandingPages) As structure_SiteClickThroughs
            ' The array is handed over to be filled in place; the returned value replaces
            ' cCount_LandingPages, while the loop bound below follows the array length.
            cCount_LandingPages = Site_ClickThroughs_Report.create_Report_Website_ClickThroughs(myPageArray, cCount_LandingPages, URL_Host)

            ' The loop walks the filled slots, leaving out the spare last one. Every one is summed
            ' and drawn as a row, in the order the array holds them.
            For idx_PageArray = 0 To myPageArray.Length - 2

                ' The footer is built only after the loop, so it reads the finished sum.
                cStr_SiteClickThroughs_Total = cStr_SiteClickThroughs_Total + myPageArray(idx_PageArray).pageViewCount

                '------------------------------------------------------------
                '	Data Table
                Dim table_Clickthrough_report_data_line As New Table
                ' Each record gets its own one-row table appended to the spanning cell, so records
                ' stack vertically one table after another.
                With table_Clickthrough_report_data_line
                    .CellSpacing = 0
                    .CellPadding = 0

                    .Style.Add(HtmlTextWriterStyle.Width, "625px")

                    .Attributes.Add("border", "0")
                End With
                td_LJR_SCTS_Report_Container.Controls.Add(table_Clickthrough_report_data_line)

                '------------------------------------------------------------
                '	Data Row 
                Dim table_Clickthrough_report_data_line_row As New TableRow
                table_Clickthrough_report_data_line.Controls.Add(table_Clickthrough_report_data_line_row)

                '--Page Link
                Dim table_cell_Clickthrough_report_PageLink As New TableCell
                With table_cell_Clickthrough_report_PageLink
                    .ColumnSpan = 1

                    .Style.Add(HtmlTextWriterStyle.Height, "32px")
                    .Style.Add(HtmlTextWriterStyle.Width, "90%")

                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

                    ' A 1px dark bottom border separates neighbouring records; the count cell
                    ' repeats it so the line runs across the full row.
                    .Style.Add("border-bottom", "solid 1px #333333")

                    .VerticalAlign = VerticalAlign.Middle
                    ' Striping by index parity: index 0 gets rgb(0,0,0), index 1 gets
                    ' rgb(44,44,44), and index 2 is black again. The count cell repeats the same
                    ' test, so both cells of a row match.
                    If idx_PageArray Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowTwoBG)
                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowOneBG)
                    End If
                End With
                table_Clickthrough_report_data_line_row.Controls.Add(table_cell_Clickthrough_report_PageLink)

                '----Page Link
                Dim link_Clickthrough_report_data_line_PageLink As New HyperLink
                With link_Clickthrough_report_data_line_PageLink
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.TextOverflow, "ellipsis")

                    ' pageRecord serves as the tooltip, the visible text and the link target
                    ' alike, so the link opens whatever address the record holds.
                    .ToolTip = myPageArray(idx_PageArray).pageRecord
                    .Text = myPageArray(idx_PageArray).pageRecord
                    .NavigateUrl = myPageArray(idx_PageArray).pageRecord
                    ' The link opens in a separate browser window or tab rather than replacing the
                    ' report page.
                    .Target = "_Blank"
                End With
                table_cell_Clickthrough_report_PageLink.Controls.Add(link_Clickthrough_report_data_line_PageLink)

                '--Page View Count
                Dim table_cell_Clickthrough_report_PageViewCount As New TableCell
                With table_cell_Clickthrough_report_PageViewCount
                    .ColumnSpan = 1

                    .Style.Add(HtmlTextWriterStyle.Height, "32px")
                    .Style.Add(HtmlTextWriterStyle.Width, "10%")

                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                    .Style.Add("border-bottom", "solid 1px #333333")

                    .VerticalAlign = VerticalAlign.Middle
                    If idx_PageArray Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowTwoBG)
                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowOneBG)
                    End If
                End With
                table_Clickthrough_report_data_line_row.Controls.Add(table_cell_Clickthrough_report_PageViewCount)

                Dim label_Clickthrough_report_data_line_PageViewCount As New Label
                With label_Clickthrough_report_data_line_PageViewCount
                    .CssClass = CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    ' "#,###" inserts group separators from the current culture: for example,
                    ' 1234567 becomes 1,234,567 under en-US. A zero count formats as an empty
                    ' string, leaving the cell blank.
                    .Text = myPageArray(idx_PageArray).pageViewCount.ToString("#,###")
                End With
                table_cell_Clickthrough_report_PageViewCount.Controls.Add(label_Clickthrough_report_data_line_PageViewCount)

            Next

            '------------------------------------------------------------
            '	Totals
            Dim table_Clickthrough_report_footer As New Table
            ' Totals sit in their own table, appended after all the row tables, with both cells in
            ' the odd-row grey.
            With table_Clickthrough_report_footer
                .CellSpacing = 0
                .CellPadding = 0

                .Style.Add(HtmlTextWriterStyle.Width, "625px")

                .Attributes.Add("border", "0")
            End With
            td_LJR_SCTS_Report_Container.Controls.Add(table_Clickthrough_report_footer)

            '------------------------------------------------------------
            '	Totals - Views
            Dim table_row_Clickthrough_report_footer As New TableRow
            table_Clickthrough_report_footer.Controls.Add(table_row_Clickthrough_report_footer)

            '--Total Descriptor
            Dim table_cell_Clickthrough_report_footer_PageLink As New TableCell
            With table_cell_Clickthrough_report_footer_PageLink
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "90%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

                .VerticalAlign = VerticalAlign.Middle

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowOneBG)
            End With
            table_row_Clickthrough_report_footer.Controls.Add(table_cell_Clickthrough_report_footer_PageLink)

            Dim label_Clickthrough_report_footer_TextDescriptor As New Label
            With label_Clickthrough_report_footer_TextDescriptor
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Total Page Views"
            End With
            table_cell_Clickthrough_report_footer_PageLink.Controls.Add(label_Clickthrough_report_footer_TextDescriptor)

            '----Page View Count
            Dim table_cell_Clickthrough_report_footer_PageViewCount As New TableCell
            With table_cell_Clickthrough_report_footer_PageViewCount
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                .VerticalAlign = VerticalAlign.Middle

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, cssColor_RowOneBG)
            End With
            table_row_Clickthrough_report_footer.Controls.Add(table_cell_Clickthrough_report_footer_PageViewCount)

            Dim label_Clickthrough_report_footer_TextCount As New Label
            With label_Clickthrough_report_footer_TextCount
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                ' Uses the same format as the rows, so a total of 1500 shows as 1,500, and a total
                ' of 0 with no records shows nothing.
                .Text = cStr_SiteClickThroughs_Total.ToString("#,###")
            End With
            table_cell_Clickthrough_report_footer_PageViewCount.Controls.Add(label_Clickthrough_report_footer_TextCount)

        End Sub

        ''' <summary>
        ''' Builds the frame of the seven day pay per click report the same way as the click-through
        ''' frame: a scrolling panel, a header row, and one spanning data cell kept in
        ''' td_LJR_PPCR_Report_Container.
        ''' </summary>
        Private Sub module_HKB_Report_PayPerClick_7Day()
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            Dim uri_Host As String = HttpContext.Current.Request.Url.Host.ToUpper

            panel_Report_LandingJournel_PayPerClicks = New Panel
            With panel_Report_LandingJournel_PayPerClicks
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = ScrollBars.Vertical
                .Visible = True
            End With

            ' Added to the same data container as the click-through panel; the two frames can
            ' coexist because each keeps its panel and data cell in separate fields.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_Report_LandingJournel_PayPerClicks)

            Dim table_LandingJournel_report_container As New Table
            With table_LandingJournel_report_container
                .CellPadding = 0
                .CellSpacing = 0

                .Style.Add(HtmlTextWriterStyle.Width, "625px")

                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")

                .Attributes.Add("border", "0")
            End With
            panel_Report_LandingJournel_PayPerClicks.Controls.Add(table_LandingJournel_report_container)

            '------------------------------------------------------------
            '	Report Table Header Row
            Dim table_row_LandingJournel_report_header As New TableRow
            table_LandingJournel_report_container.Controls.Add(table_row_LandingJournel_report_header)

            '--Page Link
            Dim table_cell_LandingJournel_report_header_PageLink As New TableCell
            With table_cell_LandingJournel_report_header_PageLink
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "90%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                .VerticalAlign = VerticalAlign.Middle
            End With
            table_row_LandingJournel_report_header.Controls.Add(table_cell_LandingJournel_report_header_PageLink)

            '----Page Link
            Dim label_LandingJournel_report_header_PageLink As New Label
            With label_LandingJournel_report_header_PageLink
                .CssClass = CssStyle_Text
                .Text = "7 Day Pay Per Click Landing Jounel&nbsp;&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            table_cell_LandingJournel_report_header_PageLink.Controls.Add(label_LandingJournel_report_header_PageLink)

            '--Page View Count
            Dim table_cell_LandingJournel_report_header_PageViewCount As New TableCell
            ' This second header cell is left-aligned but receives no child controls, so it
            ' renders as an empty 10% column.
            With table_cell_LandingJournel_report_header_PageViewCount
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")

                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                .VerticalAlign = VerticalAlign.Middle
            End With
            table_row_LandingJournel_report_header.Controls.Add(table_cell_LandingJournel_report_header_PageViewCount)

            '----Help Icon
            Dim image_LandingJournel_report_header_PageViewCount_HelpIcon As New Image
            With image_LandingJournel_report_header_PageViewCount_HelpIcon
                ' The suffix differs from the click-through icon's, so both icons get distinct IDs
                ' under one control: for example, rpt gives rpt_Landing_PayPerClick_HelpIcon.
                .ID = Me.ID & "_Landing_PayPerClick_HelpIcon"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            ' The icon is added to the first header cell, beside the title, not to the count cell
            ' it is named after.
            table_cell_LandingJournel_report_header_PageLink.Controls.Add(image_LandingJournel_report_header_PageViewCount_HelpIcon)


            '------------------------------------------------------------
            '	Report Table - Data Grid
            Dim table_row_LandingJournel_report_data_grid As New TableRow
            table_LandingJournel_report_container.Controls.Add(table_row_LandingJournel_report_data_grid)

            ' ColumnSpan 2 places this cell under both header columns; it starts with no children,
            ' and it is stored in a field so content can be added after this method returns.
            td_LJR_PPCR_Report_Container = New TableCell
            With td_LJR_PPCR_Report_Container
                .ColumnSpan = 2

                .Style.Add(HtmlTextWriterStyle.Width, "625px")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top
            End With
            table_row_LandingJournel_report_data_grid.Controls.Add(td_LJR_PPCR_Report_Container)

        End Sub

#End Region

    End Class
End Namespace
