Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Graphics
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.ComponentModel.Design
Imports AjaxControlToolkit

Imports cyneVik.CoreObjects.Tables
Imports cyneVik.CoreObjects.Tables.Constructor

Imports cyneVik.Framework.Init.Browser
Imports cyneVik.Framework.Relay.SQLControls

Imports cyneVik.GUI.cyneVik_Common_Controls

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Landing_Report
        Inherits System.Web.UI.WebControls.WebControl
        ''' <summary>
        ''' Cell that holds the backlink report rows. module_HKB_Report_BackLinks_7Days assigns it,
        ''' and it stays Nothing until that method has run, so anything that adds rows to it must
        ''' run afterwards.
        ''' </summary>
        Private td_LJR_BLR_Report_Container As TableCell
        ''' <summary>
        ''' Scrolling panel for the backlink report. It is replaced with a new Panel each time
        ''' module_HKB_Report_BackLinks_7Days runs.
        ''' </summary>
        Private panel_Report_LandingJournel_BackLinks As Panel


        ''' <summary>
        ''' Fetches the pay-per-click landings for the current host and renders them into
        ''' td_LJR_PPCR_Report_Container as collapsible day groups. When a record's weekday differs
        ''' from the previous shown record's, a new day table is opened with a clickable header and
        ''' a hidden panel. Each record then adds its own three-row table to the panel that is open.
        ''' td_LJR_PPCR_Report_Container must hold a cell before this runs, because every day table
        ''' is appended to it.
        ''' </summary>
        Private Sub generate_HKB_Report_PayPerClick_7Day()
            Dim java_Script As ClientScriptManager = Page.ClientScript
            Dim page_Type As Type = Me.GetType

            ' Upper-cased host of the current request, passed to the fill call below together with
            ' the array and its count.
            Dim domain_Host As String = HttpContext.Current.Request.Url.Host.ToUpper
            Dim color_Odd As String = "rgb(44,44,44)"
            Dim color_Even As String = "rgb(0,0,0)"

            Dim journelGet As New IXROZA_Landings_PayPerClicks_Report
            Dim landing_SQL_Statment As String = Nothing
            Dim authenticate As Integer = 0


            ' Weekday of the group that is open. It starts at -1, which no DayOfWeek value (0 to
            ' 6) equals, so the first record that is shown always opens a group.
            Dim record_Current As Integer = -1

            Dim boolean_FirstElement As Boolean = False
            ' Panel of the open day group. It stays Nothing until the first shown record, but that
            ' record always opens a group, so the panel is set before any record table is added to
            ' it.
            Dim panel_PayPer As Panel = Nothing

            ' The count is read first because it sizes the array that the fill call then writes
            ' into.
            Dim numLandingRecords As Integer = journelGet.get_Report_Website_PayPerClicks_Count
            ' In a Visual Basic array creation the bound is the upper index, so the array gets
            ' numLandingRecords + 1 slots; a count of 3 gives indices 0 to 3. A count of -1 gives
            ' an empty array, and the loop never runs.
            Dim landingStructures() As structure_PayPerClicks = New structure_PayPerClicks(numLandingRecords) {}
            Dim pullReturnValue As Integer = journelGet.create_Report_Website_PayPerClicks(landingStructures, numLandingRecords, domain_Host)
            For x As Integer = 0 To landingStructures.Length - 1
                ' Records with no landing page are skipped entirely. This includes any slot the
                ' fill call leaves empty, such as the extra slot from the bound above.
                If landingStructures(x).LandingPage IsNot Nothing Then
                    ' DayOfWeek runs from Sunday = 0 to Saturday = 6, so a record that landed on a
                    ' Wednesday gives 3 and the name "Wednesday" below. These names are fixed
                    ' English, while the header date uses the current culture's month name.
                    Dim int_DayInt As Integer = CInt(landingStructures(x).DateLanded.DayOfWeek)
                    Dim str_DayName As String = Nothing
                    Select Case int_DayInt
                        Case 0
                            str_DayName = "Sunday"
                        Case 1
                            str_DayName = "Monday"
                        Case 2
                            str_DayName = "Tuesday"
                        Case 3
                            str_DayName = "Wednesday"
                        Case 4
                            str_DayName = "Thursday"
                        Case 5
                            str_DayName = "Friday"
                        Case 6
                            str_DayName = "Saturday"
                    End Select
                    ' Groups split on weekday only, not on date, so consecutive records share one
                    ' header while their weekday stays the same. The header shows the date of the
                    ' group's first record. If the same weekday comes back in two separate runs,
                    ' it gets two groups.
                    If record_Current <> int_DayInt Then
                        record_Current = int_DayInt

                        Dim table_Days As New Table
                        With table_Days
                            .CellSpacing = 0
                            .CellPadding = 0
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Attributes.Add("border", "0")
                        End With


                        ' Each group becomes its own 625px table, appended after the previous
                        ' group's table, so groups appear in the order of the array.
                        td_LJR_PPCR_Report_Container.Controls.Add(table_Days)

                        Dim row_Day As New TableRow
                        table_Days.Controls.Add(row_Day)

                        Dim cell_DayName As New TableCell
                        With cell_DayName
                            ' Every ID in this group ends with x, the array index of the record
                            ' that opened the group. This keeps the IDs distinct even when one
                            ' weekday gets two groups.
                            .Attributes.Add("id", "td_LJR_PPCR_DayName_Folder_Field_" & x.ToString)

                            .Style.Add(HtmlTextWriterStyle.Height, "32px")
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")

                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With
                        row_Day.Controls.Add(cell_DayName)

                        Dim label_DayName As New Label
                        With label_DayName
                            ' Prefixed with Me.ID so that two instances on one page do not produce
                            ' the same label ID.
                            .ID = Me.ID & "_lbl_LJR_PPCR_DayName_Folder_Field_" & x.ToString
                            .CssClass = CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                            .Text = str_DayName & " - " & landingStructures(x).DateLanded.ToString("MMMM dd, yyyy")
                            ' The header text and the arrow image call the same client function
                            ' with three arguments: the group's panel id, the "Open" label id and
                            ' x. Both ids must match, character for character, the ones set on the
                            ' label and the panel below.
                            .Attributes.Add("onclick", "expand_LJR_PPCR_FolderContainer('_panel_LJR_PPCR_DayName_Folder_Container_" & x.ToString & "', '_lbl_LJR_PPCR_DayName_Expand_" & x.ToString & "', " & x.ToString & ");")
                            .ToolTip = "Click to show or hide these records"
                        End With
                        cell_DayName.Controls.Add(label_DayName)

                        Dim cell_DayName_Expand As New TableCell
                        With cell_DayName_Expand
                            .Attributes.Add("id", "td_LJR_PPCR_DayName_Folder_Expand_" & x.ToString)

                            .Style.Add(HtmlTextWriterStyle.Height, "32px")
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")

                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With
                        row_Day.Controls.Add(cell_DayName_Expand)

                        Dim label_DayName_Expand As New Label
                        With label_DayName_Expand
                            ' Given as a plain id attribute with no Me.ID prefix, so that it
                            ' equals the literal string passed as the second argument in both
                            ' onclick handlers.
                            .Attributes.Add("id", "_lbl_LJR_PPCR_DayName_Expand_" & x.ToString)
                            .CssClass = "_expandText"
                            .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            .Text = "Open"
                        End With
                        cell_DayName_Expand.Controls.Add(label_DayName_Expand)

                        Dim image_DayName_Folder_ExpandImage As New WebControls.Image
                        With image_DayName_Folder_ExpandImage
                            ' Server ID prefixed with Me.ID. The client function is not given this
                            ' ID; it receives the panel and label ids instead.
                            .ID = Me.ID & "_ib_LJR_PPCR_DayName_Folder_Expand_" & x.ToString
                            .CssClass = "_expandImage"
                            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")
                            .ImageUrl = java_Script.GetWebResourceUrl(page_Type, "HKB_Project.slide_Down.png")
                            .Attributes.Add("onclick", "expand_LJR_PPCR_FolderContainer('_panel_LJR_PPCR_DayName_Folder_Container_" & x.ToString & "', '_lbl_LJR_PPCR_DayName_Expand_" & x.ToString & "', " & x.ToString & ");")
                            .ToolTip = "Click to show or hide these records"
                        End With
                        cell_DayName_Expand.Controls.Add(image_DayName_Folder_ExpandImage)

                        Dim row_Day_Container_SpaceRow As New TableRow
                        table_Days.Controls.Add(row_Day_Container_SpaceRow)

                        Dim cell_Day_Container_SpaceRow As New TableCell
                        With cell_Day_Container_SpaceRow
                            ' Spans both header columns (the 90% name cell and the 10% expand
                            ' cell) to draw a 5px gap between the header and the records.
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.Height, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(44,44,44)")
                        End With
                        row_Day_Container_SpaceRow.Controls.Add(cell_Day_Container_SpaceRow)

                        Dim row_Day_Container As New TableRow
                        table_Days.Controls.Add(row_Day_Container)

                        Dim cell_Day_Container As New TableCell
                        With cell_Day_Container
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                            ' Centres what the cell holds; the hidden panel below fills it at 100%
                            ' width.
                            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                            .VerticalAlign = VerticalAlign.Top
                        End With
                        row_Day_Container.Controls.Add(cell_Day_Container)

                        panel_PayPer = New Panel
                        With panel_PayPer
                            ' A plain id attribute, like the expand label's. This string is the
                            ' first argument of both onclick handlers.
                            .Attributes.Add("id", "_panel_LJR_PPCR_DayName_Folder_Container_" & x.ToString)
                            .CssClass = "_recordContainer_PPC"
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            ' Starts hidden, so the group's records appear only after the header
                            ' text or the arrow is clicked.
                            .Style.Add(HtmlTextWriterStyle.Display, "none")
                        End With
                        cell_Day_Container.Controls.Add(panel_PayPer)
                    End If

                    ' Per-record table of three rows over three columns. The first row holds the
                    ' landing page link and the weekday. The second holds date and time, keyword
                    ' and source IP. The third holds the referrer and the search engine.
                    Dim table_Landing_Page As New Table
                    With table_Landing_Page
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    ' Goes into the panel of the most recently opened group, which is the group of
                    ' the nearest record before it with a different weekday.
                    panel_PayPer.Controls.Add(table_Landing_Page)

                    Dim row_LandingPage As New TableRow
                    table_Landing_Page.Controls.Add(row_LandingPage)
                    Dim cell_LandingPage As New TableCell
                    With cell_LandingPage
                        ' Spans two columns so that the link cell lines up over the time and
                        ' keyword cells of the second row.
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Bottom
                        ' The stripe colour follows the array index x, not the record's place in
                        ' its group: even x gives black and odd x gives rgb(44,44,44). Skipped
                        ' slots still count, so two shown records on either side of a skipped slot
                        ' get the same colour. The same test repeats for every cell of the first
                        ' two rows.
                        If x Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Even)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Odd)
                        End If

                    End With
                    row_LandingPage.Controls.Add(cell_LandingPage)

                    Dim hyper_LandingPage As New HyperLink
                    With hyper_LandingPage
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Click the link to view the page " & landingStructures(x).LandingPage
                        .Text = landingStructures(x).LandingPage
                        ' The link target goes through link_NavigateUrl, so a landing page with a
                        ' scheme other than http or https gets an empty NavigateUrl. The link text
                        ' still shows the raw value.
                        .NavigateUrl = link_NavigateUrl(landingStructures(x).LandingPage)
                        .Target = "_Blank"
                    End With
                    cell_LandingPage.Controls.Add(hyper_LandingPage)

                    Dim cell_drLanded_TimeLanded As New TableCell
                    With cell_drLanded_TimeLanded
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Bottom
                        If x Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Even)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Odd)
                        End If
                    End With
                    row_LandingPage.Controls.Add(cell_drLanded_TimeLanded)

                    Dim label_LandingPageDayName As New Label
                    With label_LandingPageDayName
                        .CssClass = CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.90em")
                        ' Repeats the weekday name from the group header at the right end of each
                        ' record.
                        .Text = str_DayName
                    End With
                    cell_drLanded_TimeLanded.Controls.Add(label_LandingPageDayName)


                    Dim row_Date_Time_Type As New TableRow
                    table_Landing_Page.Controls.Add(row_Date_Time_Type)
                    Dim cell_Time As New TableCell
                    With cell_Time
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Middle
                        If x Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Even)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Odd)
                        End If
                    End With
                    row_Date_Time_Type.Controls.Add(cell_Time)

                    Dim label_TimeName As New Label
                    With label_TimeName
                        .CssClass = CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        ' DateLanded and TimeLanded are separate fields; the short date and short
                        ' time both use the current culture's formats.
                        .Text = landingStructures(x).DateLanded.ToShortDateString & " | " & landingStructures(x).TimeLanded.ToShortTimeString
                    End With
                    cell_Time.Controls.Add(label_TimeName)

                    Dim cell_Keyword As New TableCell
                    With cell_Keyword
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "55%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Middle
                        If x Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Even)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Odd)
                        End If
                    End With
                    row_Date_Time_Type.Controls.Add(cell_Keyword)

                    Dim label_Keyword As New Label
                    With label_Keyword
                        .CssClass = CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")


                        ' Shows the referrer's keywords when they are present and falls back to
                        ' the campaign name otherwise. Either value is HTML-encoded, because Label
                        ' writes its Text without encoding.
                        If landingStructures(x).Referrer.keywords IsNot Nothing Then
                            .Text = "[" & HttpUtility.HtmlEncode(landingStructures(x).Referrer.keywords) & "]"
                        Else
                            .Text = "[" & HttpUtility.HtmlEncode(landingStructures(x).Campaign) & "]"
                        End If

                    End With
                    cell_Keyword.Controls.Add(label_Keyword)

                    ' The right-hand 20% cell of the second row, lined up under the weekday cell
                    ' above.
                    Dim cell_GEOLocation As New TableCell
                    With cell_GEOLocation
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If x Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Even)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, color_Odd)
                        End If
                    End With
                    row_Date_Time_Type.Controls.Add(cell_GEOLocation)

                    Dim hyper_GEOLocation As New HyperLink
                    With hyper_GEOLocation
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        .Text = landingStructures(x).SourceIPAddress
                        ' The source IP is URL-encoded before it goes into the query string of the
                        ' external lookup page, which opens in a new window.
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(landingStructures(x).SourceIPAddress)
                        .Target = "_Blank"
                    End With
                    cell_GEOLocation.Controls.Add(hyper_GEOLocation)

                    Dim row_Keyword_SearchEngine_HyperLinks As New TableRow
                    table_Landing_Page.Controls.Add(row_Keyword_SearchEngine_HyperLinks)

                    ' Spans two columns, under the time and keyword cells, so that the referrer
                    ' gets the wide part of the row.
                    Dim cell_Keyword_HyperLink As New TableCell
                    With cell_Keyword_HyperLink
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        ' Uses the raw CSS name because HtmlTextWriterStyle has no bottom-border
                        ' member. The line under this third row separates one record from the
                        ' next.
                        .Style.Add("border-bottom", "solid 1px #333333")
                        .VerticalAlign = VerticalAlign.Middle
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")

                    End With
                    row_Keyword_SearchEngine_HyperLinks.Controls.Add(cell_Keyword_HyperLink)
                    ' Only referrals from this ad host get a clickable referrer link; all others
                    ' show as plain text. SearchEngine must not be Nothing on any shown record,
                    ' because ToLower is called on it.
                    If landingStructures(x).SearchEngine.ToLower = "googleads.g.doubleclick.net" Then
                        Dim hyper_Keyword_SearchEngine As New HyperLink
                        With hyper_Keyword_SearchEngine
                            .CssClass = CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            ' Shows the filtered referrer, HTML-encoded, but links to the raw
                            ' referrer. The raw referrer passes through link_NavigateUrl just as
                            ' the landing page does.
                            .Text = HttpUtility.HtmlEncode(landingStructures(x).Referrer.filtered)
                            .NavigateUrl = link_NavigateUrl(landingStructures(x).Referrer.raw_Referrer)
                            .Target = "_blank"
                            .ToolTip = "Click to investigate " & landingStructures(x).Referrer.filtered
                        End With

                        cell_Keyword_HyperLink.Controls.Add(hyper_Keyword_SearchEngine)
                    Else
                        ' For every other engine the filtered referrer is shown as encoded text,
                        ' with no link.
                        Dim label_Keyword_SearchEngine As New Label
                        With label_Keyword_SearchEngine
                            .CssClass = CssStyle_LabelText
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")

                            .Text = HttpUtility.HtmlEncode(landingStructures(x).Referrer.filtered)
                        End With

                        cell_Keyword_HyperLink.Controls.Add(label_Keyword_SearchEngine)
                    End If


                    ' The olive right-hand cell of the third row, carrying the same bottom border
                    ' so that the separator runs the full width.
                    Dim cell_SearchEngine As New TableCell
                    With cell_SearchEngine
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")

                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                        .Style.Add("border-bottom", "solid 1px #333333")
                        .VerticalAlign = VerticalAlign.Middle
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")
                    End With
                    row_Keyword_SearchEngine_HyperLinks.Controls.Add(cell_SearchEngine)

                    Dim label_Keyword_SearchEngineName As New Label
                    With label_Keyword_SearchEngineName
                        .CssClass = CssStyle_LabelText
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")

                        .Text = landingStructures(x).SearchEngine
                    End With
                    cell_SearchEngine.Controls.Add(label_Keyword_SearchEngineName)

                End If
            Next
        End Sub

        ''' <summary>
        ''' Screens a value before it becomes a link target. It returns the value unchanged when it
        ''' is an absolute http or https URL, or a relative one with no scheme-like prefix;
        ''' otherwise it returns an empty string.
        ''' </summary>
        Private Function link_NavigateUrl(ByVal url As String) As String
            ' Nothing and empty strings come back as they are, so an unset value leaves the link
            ' with no target.
            If String.IsNullOrEmpty(url) Then Return url
            ' The checks use the trimmed text, but every non-empty return that passes gives back
            ' the original url, surrounding spaces included.
            Dim candidate As String = url.Trim()
            Dim parsed As Uri = Nothing
            If Uri.TryCreate(candidate, UriKind.Absolute, parsed) Then
                If parsed.Scheme = Uri.UriSchemeHttp OrElse parsed.Scheme = Uri.UriSchemeHttps Then Return url
                Return String.Empty
            End If
            ' For text that did not parse as absolute, a colon that comes before the first '/',
            ' '?' or '#', or a colon with none of them after it, is treated as a scheme.
            Dim index_Colon As Integer = candidate.IndexOf(":"c)
            Dim index_Delimiter As Integer = candidate.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
            ' Example: in "page.aspx?t=10:30" the '?' is at index 9 and the colon at 14, so the
            ' value is returned. In "/a:b" the '/' is at index 0, so it is returned too. Text with
            ' no colon at all always passes.
            If index_Colon >= 0 AndAlso (index_Delimiter < 0 OrElse index_Colon < index_Delimiter) Then Return String.Empty
            Return url
        End Function

        ''' <summary>
        ''' Builds the backlink report frame inside td_HKB_Report_Container_Data_Container, which
        ''' module_HKB_Dashboard_Reports creates before calling this method. The frame is an 800px
        ''' scrolling panel holding a table with a header row (title and help icon) and one empty
        ''' cell, kept in td_LJR_BLR_Report_Container for the result rows.
        ''' </summary>
        Private Sub module_HKB_Report_BackLinks_7Days()
            Dim java_Script As ClientScriptManager = Page.ClientScript
            Dim page_Type As Type = Me.GetType

            Dim domain_Host As String = HttpContext.Current.Request.Url.Host.ToUpper

            panel_Report_LandingJournel_BackLinks = New Panel
            With panel_Report_LandingJournel_BackLinks
                ' The fixed 800px height with vertical scroll bars keeps a long report inside the
                ' panel instead of stretching the page.
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = ScrollBars.Vertical
                .Visible = True
            End With
            ' Added after any panels already built into the same cell, so the report panels stack
            ' in the order they are built.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_Report_LandingJournel_BackLinks)

            Dim table_PPC_BackLinks_Reports As New Table
            With table_PPC_BackLinks_Reports
                .CellPadding = 0
                .CellSpacing = 0
                ' 96% of the 650px panel, which leaves room for the vertical scroll bar.
                .Style.Add(HtmlTextWriterStyle.Width, "96%")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")

                .Attributes.Add("border", "0")
            End With
            panel_Report_LandingJournel_BackLinks.Controls.Add(table_PPC_BackLinks_Reports)

            Dim row_PPC_BackLinks_Header As New TableRow
            table_PPC_BackLinks_Reports.Controls.Add(row_PPC_BackLinks_Header)
            Dim cell_PPC_BackLinks_Header_Name As New TableCell
            With cell_PPC_BackLinks_Header_Name
                ' Spans four columns to match the result cell below, which also spans four.
                .ColumnSpan = 4
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            row_PPC_BackLinks_Header.Controls.Add(cell_PPC_BackLinks_Header_Name)

            Dim label_PPC_BackLinks_Header_Name As New Label
            With label_PPC_BackLinks_Header_Name
                .CssClass = CssStyle_Text
                ' Two non-breaking spaces separate the title from the help icon added next.
                .Text = "7 Day BackLink Landing Jounel&nbsp;&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            cell_PPC_BackLinks_Header_Name.Controls.Add(label_PPC_BackLinks_Header_Name)

            Dim image_Help_Information As New WebControls.Image
            With image_Help_Information
                ' The Me.ID prefix keeps this icon's ID distinct from the other report help icons
                ' and from other instances of the control.
                .ID = Me.ID & "_Landing_Backlinks_HelpIcon"
                .ImageUrl = java_Script.GetWebResourceUrl(page_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            cell_PPC_BackLinks_Header_Name.Controls.Add(image_Help_Information)

            Dim row_LJR_BLR_Result_Rows_Container As New TableRow
            table_PPC_BackLinks_Reports.Controls.Add(row_LJR_BLR_Result_Rows_Container)

            ' Kept in the field rather than a local, so that result rows can be added to it after
            ' this method returns. It spans all four header columns.
            td_LJR_BLR_Report_Container = New TableCell
            With td_LJR_BLR_Report_Container
                .ColumnSpan = 4
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            row_LJR_BLR_Result_Rows_Container.Controls.Add(td_LJR_BLR_Report_Container)
        End Sub

    End Class
End Namespace
