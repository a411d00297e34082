' Builds two report sections inside this web control: a list of direct page landings and a table
' of page bounce rates. Each generator asks a report object for an entry count, sizes an array
' from it, lets that object fill the array for the current upper-cased request host, and then
' emits one table per filled entry, alternating the row backgrounds by index.
' module_HKB_Report_PageBounce builds the scrolling bounce-rate panel and header and stores its
' body cell in td_LJR_PBR_Report_Container. generate_HKB_Report_PageBounce appends rows to that
' field, so it must run after the module method has set it.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HKB_Project.web_Functions
Namespace HKB_Project.cyneVik
Partial Public Class HKB_Landing_Report
    Inherits WebControl


    ''' <summary>
    ''' Body cell of the bounce-rate table; it is created in module_HKB_Report_PageBounce and every
    ''' per-page table from generate_HKB_Report_PageBounce is added to it.
    ''' </summary>
    Private td_LJR_PBR_Report_Container As TableCell
    ''' <summary>
    ''' Fixed-height, vertically scrolling panel that holds the bounce-rate header table and its
    ''' body cell.
    ''' </summary>
    Private panel_Report_BounceRates As Panel


    ''' <summary>
    ''' Adds one two-row table per landing page to td_LJR_DPL_Report_Container: a clickable name row
    ''' with the landing count, and a hidden keyword row that client script expands or collapses by
    ''' panel id.
    ''' </summary>
    Private Sub generate_HKB_Report_DirectPageLandings()
        Dim cs As ClientScriptManager = Me.Page.ClientScript
        Dim cstype As Type = Me.GetType()
        ' The host is upper-cased before it is passed to the report object, so case differences in
        ' the request URL do not produce different hosts.
        Dim requestHost As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper
        ' Even array indices get DivOddBgColor (black) and odd indices get DivEvenBgColor, so the
        ' names are the reverse of the index parity they are used for.
        Dim DivEvenBgColor As String = "rgb(44,44,44)"
        Dim DivOddBgColor As String = "rgb(0,0,0)"

        Dim DPL_Report As HKB_Landings_DirectPageLandings_Report_Class = New HKB_Landings_DirectPageLandings_Report_Class

        ' In Visual Basic the declaration gives an upper bound rather than a length, so a count of
        ' 3 creates slots 0 to 3, four in all.
        Dim dplArrayCount = DPL_Report.get_Report_Direct_PageLandings_Count
        Dim dplArray(dplArrayCount) As structure_directPageLandings
        ' The report object fills dplArray in place; any slot it leaves unset keeps a Nothing
        ' pageRecord and is skipped below.
        Dim dplcount = DPL_Report.create_Report_Direct_PageLandings(dplArray, dplArrayCount, requestHost)


        For i As Integer = 0 To dplArray.Length - 1 Step 1
            ' Skipped slots still advance i, so the striping and the numbered ids follow the array
            ' index, not the position of the visible row.
            If dplArray(i).pageRecord Is Nothing Then
                Continue For
            End If
            Dim pageKeywords() As String = Nothing
            ' Each comma-separated piece counts as one keyword phrase; for example, "a,b,c" gives
            ' three entries and a keywordcount of 3.
            pageKeywords = dplArray(i).pageKeyword.Split(",")

            Dim keywordcount As Integer = pageKeywords.Length

            Dim tbl_landing_page_container As New Table
            With tbl_landing_page_container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            ' The outer table is attached before its rows are built, and each later row and cell
            ' is attached as soon as it is created.
            td_LJR_DPL_Report_Container.Controls.Add(tbl_landing_page_container)

            Dim td_name_tr As New TableRow
            tbl_landing_page_container.Controls.Add(td_name_tr)
            Dim td_bounce_1 = New TableCell
            With td_bounce_1
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .VerticalAlign = VerticalAlign.Middle
                ' Index 0 gets rgb(0,0,0) and index 1 gets rgb(44,44,44), and the pattern repeats;
                ' both cells of the name row and the keyword cell use the same test, so a whole
                ' entry shares one colour.
                If (i Mod 2 = 0) Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivOddBgColor)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivEvenBgColor)
                End If
            End With
            td_name_tr.Controls.Add(td_bounce_1)

            Dim lbl_page_name As New Label
            With lbl_page_name
                ' The id is prefixed with this control's ID and suffixed with the index, which
                ' keeps the labels distinct when there are several entries or several report
                ' controls on a page.
                .ID = Me.ID & "_hl_PageStatistics_PageName_" & i.ToString
                .CssClass = Me.CssStyle_PageLinks
                ' The page record is HTML-encoded, so characters such as < or & appear as text
                ' inside the label.
                .Text = HttpUtility.HtmlEncode(dplArray(i).pageRecord)
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                ' The first argument is the same literal id that is given to keywordPanel below
                ' through its id attribute, so the two strings must change together or the click
                ' will not find the panel.
                .Attributes.Add("onclick", "expand_Keywords_Container('_panel_DPL_Keyword_Container_" & i.ToString & "', " & i.ToString & ");")
                .ToolTip = "Click to view keywords"
            End With
            td_bounce_1.Controls.Add(lbl_page_name)

            Dim td_bounce_3 = New TableCell
            With td_bounce_3
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "5%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .VerticalAlign = VerticalAlign.Middle
                If (i Mod 2 = 0) Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivOddBgColor)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivEvenBgColor)
                End If
            End With
            td_name_tr.Controls.Add(td_bounce_3)

            Dim lbl_page_name_count As New Label
            With lbl_page_name_count
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                ' The "#,###" format groups thousands, so 1234 renders as "1,234"; a count of 0
                ' renders as an empty string because the pattern has no forced digit.
                .Text = String.Format("{0:#,###}", dplArray(i).pageRecord_Count)
            End With
            td_bounce_3.Controls.Add(lbl_page_name_count)

            '---Keyword Rows---'
            Dim td_RowKeywords As New TableRow
            tbl_landing_page_container.Controls.Add(td_RowKeywords)

            Dim td_bounce_5 = New TableCell
            With td_bounce_5
                ' This cell spans both columns of the name row, so the keyword panel takes the
                ' full 625px width under the page name and its count.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "8px")
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add("border-bottom", "solid 1px #333333")
                .VerticalAlign = VerticalAlign.Top
                If (i Mod 2 = 0) Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivOddBgColor)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivEvenBgColor)
                End If
            End With
            td_RowKeywords.Controls.Add(td_bounce_5)

            Dim keywordPanel As New Panel
            With keywordPanel
                ' The id is written as a raw attribute rather than through the ID property, so the
                ' rendered id is exactly this string with no naming-container prefix, matching the
                ' onclick arguments.
                .Attributes.Add("id", "_panel_DPL_Keyword_Container_" & i.ToString)
                .CssClass = "_dpl_keyword_container"
                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add("min-height", "64px")
                .Style.Add("max-height", "450px")
                ' The panel renders hidden, and only the client-side expand and collapse calls
                ' change its visibility.
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            td_bounce_5.Controls.Add(keywordPanel)

            '-- table to contain keywords --'
            Dim tbl_KeywordContainer As New Table
            With tbl_KeywordContainer
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            keywordPanel.Controls.Add(tbl_KeywordContainer)

            '-- Keyword List Header --'
            Dim tr_Header As New TableRow
            tbl_KeywordContainer.Controls.Add(tr_Header)
            Dim td_KeywordContainer_Header As New TableCell
            With td_KeywordContainer_Header
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "15px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(135,206,250)")
            End With
            tr_Header.Controls.Add(td_KeywordContainer_Header)

            Dim lbl_KeywordContainer_Header_Label As New Label
            With lbl_KeywordContainer_Header_Label
                ' The header text is a count of the comma-separated pieces, formatted with the
                ' same "#,###" thousands pattern as the landing count.
                .ID = Me.ID & "_lbl_DPL_Keyword_Container_Header_Label_" & i.ToString
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(20,20,20)")
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = String.Format("{0:#,###}", keywordcount) & " Keyword phrase(s) where used to find this page"
            End With
            td_KeywordContainer_Header.Controls.Add(lbl_KeywordContainer_Header_Label)

            Dim td_KeywordContainer_Header_Close As New TableCell
            With td_KeywordContainer_Header_Close
                .Style.Add(HtmlTextWriterStyle.Width, "5%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(135,206,250)")
            End With
            tr_Header.Controls.Add(td_KeywordContainer_Header_Close)

            Dim img_close_x As New Image
            With img_close_x
                .ID = Me.ID & "_img_DPL_Keyword_Container_Header_Close_" & i.ToString
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                ' The collapse call takes the same panel id and index as the expand call on the
                ' page-name label, so both address the same keyword container.
                .Attributes.Add("onclick", "collapse_Keywords_Container('_panel_DPL_Keyword_Container_" & i.ToString & "', " & i.ToString & ");")
                ' The icon is served as an embedded web resource that is resolved against the
                ' assembly of this control's runtime type, so the resource name must match an
                ' embedded file in that assembly.
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.slide_Up.png")
            End With
            td_KeywordContainer_Header_Close.Controls.Add(img_close_x)

            Dim td_KeywordContainer_Data As New TableRow
            tbl_KeywordContainer.Controls.Add(td_KeywordContainer_Data)
            Dim td_KeywordContainer_Data_tc As New TableCell

            With td_KeywordContainer_Data_tc
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add("min-height", "64px")
                .Style.Add("max-height", "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(255,255,255)")
                .VerticalAlign = VerticalAlign.Top
            End With
            td_KeywordContainer_Data.Controls.Add(td_KeywordContainer_Data_tc)

            Dim keywordPanel_Content As New Panel
            With keywordPanel_Content
                ' This inner content panel also starts hidden and carries its own index-numbered
                ' id and the "_dpl_keyword_content" class.
                .Attributes.Add("id", "_panel_DPL_Keyword_Content" & i.ToString)
                .CssClass = "_dpl_keyword_content"
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Margin, "10px")
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            td_KeywordContainer_Data_tc.Controls.Add(keywordPanel_Content)

            Dim keywordText As New Label
            With keywordText
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(20,20,20)")
                ' An empty keyword string shows a bold fallback message instead of an empty panel.
                If dplArray(i).pageKeyword.Length > 0 Then
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.90em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' The keywords are URL-decoded first, so "%20" and "+" become spaces, and then
                    ' HTML-encoded, because the Label writes its Text out as raw markup.
                    .Text = HttpUtility.HtmlEncode(HttpUtility.UrlDecode(dplArray(i).pageKeyword))
                Else
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "No Valid Keywords were Recorded"
                End If
            End With
            keywordPanel_Content.Controls.Add(keywordText)
        Next


    End Sub


    ''' <summary>
    ''' Builds the bounce-rate section shell: a scrolling panel with a two-column header ("Direct
    ''' Page Landings Bounce Rate" and "%") and one full-width body row whose cell is stored for
    ''' generate_HKB_Report_PageBounce to fill.
    ''' </summary>
    Private Sub module_HKB_Report_PageBounce()
        Dim cs As ClientScriptManager = Me.Page.ClientScript
        Dim cstype As Type = Me.GetType()
        Dim requestHost As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper


        ' -- Report Container -- '


        panel_Report_BounceRates = New Panel
        ' The height is fixed at 800px with vertical scrollbars, so a long list of pages scrolls
        ' inside the panel while the page layout stays the same height.
        With panel_Report_BounceRates
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' The panel is attached to the shared report data container, and the header and body are
        ' built inside it afterwards.
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_Report_BounceRates)

        Dim table_main As New Table
        With table_main
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        panel_Report_BounceRates.Controls.Add(table_main)

        Dim td_name_hdr_tr As New TableRow
        table_main.Controls.Add(td_name_hdr_tr)
        Dim td_name_hdr_tc As New TableCell
        With td_name_hdr_tc
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "90%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        td_name_hdr_tr.Controls.Add(td_name_hdr_tc)

        Dim lbl_bounce_column_1_hdr As New Label
        With lbl_bounce_column_1_hdr
            .CssClass = Me.CssStyle_Text
            ' The &nbsp; entities render as spaces because Label text is not encoded.
            .Text = "Direct Page Landings Bounce Rate&nbsp;&nbsp;"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
        End With
        td_name_hdr_tc.Controls.Add(lbl_bounce_column_1_hdr)

        Dim img_help_icon As New Image
        With img_help_icon
            ' The help icon is given an id built from the control's ID so that client script can
            ' locate it; no click handler is attached here.
            .ID = Me.ID & "_Landing_BounceRate_HelpIcon"
            .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_name_hdr_tc.Controls.Add(img_help_icon)


        Dim td_bounce_2 = New TableCell
        With td_bounce_2
            .ColumnSpan = 1
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "10%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "regular")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        td_name_hdr_tr.Controls.Add(td_bounce_2)
        Dim lbl_bounce_column_2_hdr As New Label
        With lbl_bounce_column_2_hdr
            .CssClass = Me.CssStyle_Text
            .Text = "%"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
        End With
        td_bounce_2.Controls.Add(lbl_bounce_column_2_hdr)

        ' -- Direct Landings Bounce / Landing Page Bounce Container -- '
        Dim td_name_tr As New TableRow
        table_main.Controls.Add(td_name_tr)
        ' Assigning the field here is what allows generate_HKB_Report_PageBounce to add rows; if
        ' that method runs first, the field is still Nothing.
        td_LJR_PBR_Report_Container = New TableCell
        With td_LJR_PBR_Report_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        td_name_tr.Controls.Add(td_LJR_PBR_Report_Container)


    End Sub


    ''' <summary>
    ''' Appends one table per page to td_LJR_PBR_Report_Container. Each table shows a link to the
    ''' page, a rating word chosen from its bounce rate, and the rate as a percentage.
    ''' </summary>
    Private Sub generate_HKB_Report_PageBounce()
        Dim cs As ClientScriptManager = Me.Page.ClientScript
        Dim cstype As Type = Me.GetType()
        Dim requestHost As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper
        Dim DivEvenBgColor As String = "rgb(44,44,44)"
        Dim DivOddBgColor As String = "rgb(0,0,0)"
        Dim PageBounceRate_Report As HKB_Landings_PageBounceRate_Report = New HKB_Landings_PageBounceRate_Report

        ' The array is declared with the count as its upper bound, which gives count + 1 slots,
        ' and create_Report_Page_BounceRate fills them for the current host.
        Dim PBRArrayCount = PageBounceRate_Report.get_Report_Page_BounceRate_Count
        Dim PBRArray(PBRArrayCount) As structure_pageBounceRate
        Dim PBRCount = PageBounceRate_Report.create_Report_Page_BounceRate(PBRArray, PBRArrayCount, requestHost)

        ' The loop covers indices 0 to PBRArrayCount - 1 and, unlike the landings loop, does not
        ' test for empty slots.
        For i As Integer = 0 To PBRArrayCount - 1 Step 1

            Dim tbl_bounce_container As New Table
            With tbl_bounce_container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            td_LJR_PBR_Report_Container.Controls.Add(tbl_bounce_container)

            Dim td_name_tr As New TableRow
            tbl_bounce_container.Controls.Add(td_name_tr)
            Dim td_bounce_1 = New TableCell
            With td_bounce_1
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "90%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add("border-bottom", "solid 1px #333333")
                .VerticalAlign = VerticalAlign.Middle
                ' The striping uses the same parity rule as the landings report: even indices are
                ' black and odd indices are rgb(44,44,44).
                If (i Mod 2 = 0) Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivOddBgColor)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivEvenBgColor)
                End If
            End With
            td_name_tr.Controls.Add(td_bounce_1)

            Dim hyp_page_name As New HyperLink
            With hyp_page_name
                .CssClass = Me.CssStyle_PageLinks
                .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                ' The raw page record is used for both the tooltip and the link target, and only
                ' the visible text is HTML-encoded.
                .ToolTip = PBRArray(i).pageRecord
                .Text = HttpUtility.HtmlEncode(PBRArray(i).pageRecord)
                .NavigateUrl = PBRArray(i).pageRecord
                .Target = "_Blank"
            End With
            td_bounce_1.Controls.Add(hyp_page_name)

            Dim lbl_page_rating As New Label
            With lbl_page_rating
                .CssClass = Me.CssStyle_MiniText
                .Style.Add(HtmlTextWriterStyle.Color, "Gray")
                ' The rating uses the integer bounce rate; a fractional value would be converted
                ' to an Integer before the thresholds are checked.
                Dim bouncerateCount As Integer = PBRArray(i).pageBounceRate
                ' The thresholds are checked from highest to lowest and the first match wins; for
                ' example, 80 fails the 90 test and passes 75, giving "Needs Improvement", while
                ' 30 gives "Successful".
                If bouncerateCount >= 90 Then
                    .Text = " - <span style=""color: rgb(255,99,71); font-weight: bold;"">Page Failure</span>"
                ElseIf bouncerateCount >= 75 Then
                    .Text = " - <span style=""color: rgb(255,165,0); font-weight: bold;"">Needs Improvement</span>"
                ElseIf bouncerateCount >= 50 Then
                    .Text = " - <span style=""color: rgb(238,221,130); font-weight: bold;"">OK</span>"
                ElseIf bouncerateCount >= 25 Then
                    .Text = " - <span style=""color: rgb(189,183,107); font-weight: bold;"">Successful</span>"
                ElseIf bouncerateCount >= 0 Then
                    .Text = " - <span style=""color: rgb(154,205,50); font-weight: bold;"">Excellent</span>"
                End If
            End With
            td_bounce_1.Controls.Add(lbl_page_rating)

            Dim td_bounce_3 = New TableCell
            With td_bounce_3
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add("border-bottom", "solid 1px #333333")
                .VerticalAlign = VerticalAlign.Middle
                If (i Mod 2 = 0) Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivOddBgColor)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, DivEvenBgColor)
                End If
            End With
            td_name_tr.Controls.Add(td_bounce_3)

            Dim lbl_page_bounce_percent As New Label
            With lbl_page_bounce_percent
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.8em")
                ' The rate is concatenated as-is with a "%" sign; for example, 42 displays as
                ' "42%".
                .Text = PBRArray(i).pageBounceRate & "%"
            End With
            td_bounce_3.Controls.Add(lbl_page_bounce_percent)

        Next


    End Sub


End Class
End Namespace
