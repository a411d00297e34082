' Builds, as server controls, three parts of the crawler report: a collapsible seven-day journal
' of crawler visits, and two panels that show the robots.txt and sitemap.xml file contents. The
' journal method loads its records from HKB_Crawler_Report_Journel_7Day into an array. It groups
' consecutive records by weekday under clickable headers, whose client ids are handed to the
' script function expand_CS_SBN_LJ7DAY_FolderContainer, and adds each record as its own small
' table. Each file display is built in two calls: the module_ method creates a scrollable panel, a
' header and an empty container cell kept in a class field, and the matching generate_ method then
' fills that cell with a table holding a LiteralControl field. So each module_ call has to run
' before its generate_ partner, or the generate_ method has no container cell to add to.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports Statements "

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Crawler_Report
    Inherits WebControl

#Region " Control Declaraitions "


#Region " Robots.txt and Sitemap.xml File Display Controls "



#End Region

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Generates the Virtual Journel 7-Day report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub generate_HKB_Report_7Day_Journel()

        ' *** Start Dyanmic Script Injection ***
        Dim cs As ClientScriptManager = Page.ClientScript
        ' The script manager and this control's type are used together to build URLs for images
        ' embedded as web resources, such as the slide_Down.png icon on each day header.
        Dim t As Type = Me.GetType

        ' Retrieve report data results - Virtual Journel Entries
        Dim v_ServerHostingDomain As String         ' Scratch pad to store version text
        ' Supplies both the record count and the filled record array that drive the whole report
        ' loop below.
        Dim virtualJournel As HKB_Crawler_Report_Journel_7Day       ' HKB_Crawler_Report_Journel

        ' Virtual Journel 7-Day Report
        Dim virtualJournel_7DayResults As structure_CrawlerStatisitcs_7Day()
        ' Receives the return value of create_Crawler_Statistics_Report; the loop below is bounded
        ' by the record count, not by this value.
        Dim virtualJournel_7DayResults_RowCount As Integer = 0      ' structure record counter
        ' Sets the array size and the loop bound; a count of zero adds nothing to the journal
        ' container.
        Dim virtualJournel_7DayResults_RecordCount As Integer       ' structure_CrawlerStatistics_Monthly record counter
        ' Holds today's date with the time part removed.
        Dim v_VisitHistoryCurrentDate As DateTime           ' CS_Server Current Date

        ' Get the application root URL 
        v_ServerHostingDomain = CStr(HttpContext.Current.Request.Url.Host.ToLower)
        ' Formatting Now as yyyy-MM-dd and converting it back with CDate removes the time of day,
        ' leaving midnight of the current server date.
        v_VisitHistoryCurrentDate = CDate(Date.Now.ToString("yyyy-MM-dd"))

        ' Virtual Journel 7-Day Report 
        virtualJournel = New HKB_Crawler_Report_Journel_7Day

        ' The count comes from the journal object before the array is sized, so this call has to
        ' come before the ReDim and the fill call that follows.
        virtualJournel_7DayResults_RecordCount = CInt(virtualJournel.get_Report_Count())
        ' ReDim takes an upper bound, not a length: a count of 5 gives six slots, indexes 0 to 5.
        ' The fill call on the next statement gets both the array and the count, and the loop
        ' reads only indexes 0 to count minus 1.
        ReDim virtualJournel_7DayResults(virtualJournel_7DayResults_RecordCount)

        ' HKB_Crawler_Report_Journel_7Day.create_Crawler_Statistics_Report(crawlerStatistics_Monthly_Results(),record count)
        virtualJournel_7DayResults_RowCount = virtualJournel.create_Crawler_Statistics_Report(virtualJournel_7DayResults, virtualJournel_7DayResults_RecordCount)

        ' Row shading alternates on the record index i across the whole report, not within each
        ' day group: records 0, 2 and 4 get this grey whatever day they belong to.
        Dim col_EvenRow As String = "rgb(44,44,44)"
        ' Used for odd indexes such as 1, 3 and 5.
        Dim col_OddRow As String = "rgb(0,0,0)"

        '---
        '--- Generate 7-Day Virtual Journel Data Rows
        '---

        ' Scratch pad variables
        Dim v_Scratchpad_DayNumber As Integer = 0                   ' scratch pad number
        ' Keeps the weekday name of the current record so both the group header and each record's
        ' right-hand cell can show it.
        Dim v_Scratchpad_DayNumberAsDayOfWeek As String = Nothing   ' scratch pad text - day of week
        ' The -1 start value can never match a DayOfWeek number (0 to 6), so the first record
        ' always opens a new day group and creates the panel that later records are added to.
        Dim v_Scratchpad_Day As Integer = -1                        ' scratch pad date

        ' Panel controls
        Dim panel_7Day_Report_Folder_Container As Panel = Nothing

        ' Variables for creating a dynamic table that does not have a server control
        Dim table_7Day_Report As Table = Nothing
        ' Reused for each record: the variable first points at the link and weekday row, then at
        ' the detail row.
        Dim tr_7Day_Report As TableRow = Nothing
        ' Reused for the three cells of every record, so each cell must be added to its row before
        ' the variable is reassigned.
        Dim tc_7Day_Report As TableCell = Nothing

        ' Each pass adds one record. A new day header is added only when the weekday changes from
        ' the previous record, so records are grouped correctly only when records of the same day
        ' come next to each other in the array.
        For i As Integer = 0 To virtualJournel_7DayResults_RecordCount - 1

            ' DayOfWeek numbers Sunday as 0 through Saturday as 6, so the Select below covers
            ' every value and always sets a name; for example a record on a Wednesday gives 3 and
            ' the name "Wednesday".
            v_Scratchpad_DayNumber = CInt(virtualJournel_7DayResults(i).VisitDate.DayOfWeek)
            ' The names are fixed English strings, so they do not follow the server culture,
            ' unlike the month name in the header date below.
            Select Case v_Scratchpad_DayNumber
                Case Is = 0
                    v_Scratchpad_DayNumberAsDayOfWeek = "Sunday"
                Case Is = 1
                    v_Scratchpad_DayNumberAsDayOfWeek = "Monday"
                Case Is = 2
                    v_Scratchpad_DayNumberAsDayOfWeek = "Tuesday"
                Case Is = 3
                    v_Scratchpad_DayNumberAsDayOfWeek = "Wednesday"
                Case Is = 4
                    v_Scratchpad_DayNumberAsDayOfWeek = "Thursday"
                Case Is = 5
                    v_Scratchpad_DayNumberAsDayOfWeek = "Friday"
                Case Is = 6
                    v_Scratchpad_DayNumberAsDayOfWeek = "Saturday"
            End Select

            ' Build the section header content

            ' Read the scratchpad day variable and compare it to the day of 
            ' the week stored in the current 7-Day Crawler Metaintelligence instance
            ' (VisitDate.DayOfWeek object)
            ' If the day numbers do not match, create a new Folder container table header 
            ' and add the data to the table.
            ' Then reset the scratchpad variable and create a new table for the new content
            If v_Scratchpad_Day <> v_Scratchpad_DayNumber Then

                ' Reset the day container control
                v_Scratchpad_Day = v_Scratchpad_DayNumber


                ' Each day group gets its own outer table, added straight to the journal container
                ' cell in the order the groups are met.
                table_7Day_Report = New Table
                With table_7Day_Report
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                ' Groups appear on the page in array order because each outer table is appended
                ' here as soon as its first record is reached.
                td_CR_VJ_7Day_Report_Container.Controls.Add(table_7Day_Report)

                ' ****************************************************************
                ' Table rows for the Folder Container that contains the 7-days
                ' of Virtual Journel data
                ' ****************************************************************

                ' Folder Branch Row
                Dim tr_7Day_InfoSection_Header As New TableRow
                ' Header row layout: an 80 percent cell with the clickable day title, and a 20
                ' percent cell with the Open text and slider image.
                table_7Day_Report.Controls.Add(tr_7Day_InfoSection_Header)

                ' Folder name title text cell - TextAlign left
                Dim tc_7Day_FolderName_InfoSection As New TableCell
                With tc_7Day_FolderName_InfoSection
                    ' Ids are suffixed with the index of the group's first record, so two groups
                    ' never share an id; for example a group starting at record 4 gets the suffix
                    ' _4.
                    .Attributes.Add("id", "td_CR_VJ_7Day_Report_Folder_Header_Left_" & i.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "80%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tr_7Day_InfoSection_Header.Controls.Add(tc_7Day_FolderName_InfoSection)
 
                ' 7-Day Header Title
                Dim lbl_CR_7Day_SBN_Title As New Label
                With lbl_CR_7Day_SBN_Title
                    ' This label uses the server ID property, which takes this control's ID as a
                    ' prefix, while the panel and slider label set a literal id attribute that the
                    ' script call can find by exact name.
                    .ID = Me.ID & "_lbl_CR_SBN_FolderName_7Day_Field_" & i.ToString
                    .CssClass = CssStyle_PageLinks '"labelSmall"
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                    ' Shows, for example, "Friday - " followed by the visit date in full
                    ' month-name format such as MMMM dd, yyyy of the group's first record.
                    .Text = v_Scratchpad_DayNumberAsDayOfWeek & " - " & virtualJournel_7DayResults(i).VisitDate.ToString("MMMM dd, yyyy")
                    ' The three arguments are the panel id, the slider label id and the group
                    ' index. The strings must match the id attributes set on the panel and on the
                    ' slider label below, or clicking the header finds nothing to toggle.
                    .Attributes.Add("onclick", "expand_CS_SBN_LJ7DAY_FolderContainer('_panel_CR_VJ_7Day_Report_Folder_Container_" & _
                        i.ToString & "', '_lbl_CR_VJ_7Day_Report_Slider_Field_" & _
                        i.ToString & "', " & _
                        i.ToString & ");")
                    ' The title label and the slider image both carry the same onclick call, so
                    ' either one toggles the group.
                    .ToolTip = "Click to show or hide these records"

                End With
                tc_7Day_FolderName_InfoSection.Controls.Add(lbl_CR_7Day_SBN_Title)

                ' Switches title text cell - TextAlign Right
                Dim tc_7Day_FolderSwitches_InfoSection As New TableCell
                With tc_7Day_FolderSwitches_InfoSection
                    .Attributes.Add("id", "td_CR_VJ_7Day_Report_Folder_Header_Right_" & i.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "20%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tr_7Day_InfoSection_Header.Controls.Add(tc_7Day_FolderSwitches_InfoSection)


                ' Insert the Slider text 
                Dim lbl_CR_7Day_Slider As New Label
                With lbl_CR_7Day_Slider
                    ' This literal id is the second argument of the toggle call above, so the
                    ' prefix and suffix must stay identical in both places.
                    .Attributes.Add("id", "_lbl_CR_VJ_7Day_Report_Slider_Field_" & i.ToString)
                    .CssClass = "_expandText"
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' Starts as Open because the group's panel is created hidden.
                    .Text = "Open"
                End With
                tc_7Day_FolderSwitches_InfoSection.Controls.Add(lbl_CR_7Day_Slider)

                ' Insert a slider image
                Dim img_CR_VJ_Slider As New Image
                With img_CR_VJ_Slider
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                    ' The slide_Down.png image must be embedded under this exact resource name and
                    ' registered for the control's assembly, or the URL will not resolve.
                    .ImageUrl = cs.GetWebResourceUrl(t, "HKB_Project.slide_Down.png")
                    ' Same toggle call as the title label, with the same three arguments built
                    ' from the group index.
                    .Attributes.Add("onclick", "expand_CS_SBN_LJ7DAY_FolderContainer('_panel_CR_VJ_7Day_Report_Folder_Container_" & _
                       i.ToString & "', '_lbl_CR_VJ_7Day_Report_Slider_Field_" & _
                       i.ToString & "', " & _
                       i.ToString & ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                tc_7Day_FolderSwitches_InfoSection.Controls.Add(img_CR_VJ_Slider)

                ' Folder Panel Row
                ' Insert a spacer row that separates the folder container header from the folder container body
                Dim tr_7Day_InfoSection_HR_Spacer As New TableRow
                table_7Day_Report.Controls.Add(tr_7Day_InfoSection_HR_Spacer)
                Dim tc_InfoSection_7Day_HR_Spacer As New TableCell
                With tc_InfoSection_7Day_HR_Spacer
                    ' Spans the header and body with a 5-pixel black band between the day title
                    ' and the collapsible records.
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                End With
                tr_7Day_InfoSection_HR_Spacer.Controls.Add(tc_InfoSection_7Day_HR_Spacer)

                ' Folder Panel Row
                Dim tr_7Day_Report_Folder_Container As New TableRow
                table_7Day_Report.Controls.Add(tr_7Day_Report_Folder_Container)

                Dim tc_7Day_Report_Folder_Container As New TableCell

                With tc_7Day_Report_Folder_Container
                    ' Spans both header columns so the hidden panel uses the full 625-pixel width.
                    .ColumnSpan = 2
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                    .VerticalAlign = VerticalAlign.Top
                End With
                tr_7Day_Report_Folder_Container.Controls.Add(tc_7Day_Report_Folder_Container)

                ' Container for the Folder name
                panel_7Day_Report_Folder_Container = New Panel
                With panel_7Day_Report_Folder_Container
                    ' Must equal the first argument of the toggle calls above; the script shows or
                    ' hides this panel by that id.
                    .Attributes.Add("id", "_panel_CR_VJ_7Day_Report_Folder_Container_" & i.ToString)
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    ' Groups start collapsed; only the client script can make them visible.
                    .Style.Add(HtmlTextWriterStyle.Display, "none")
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                End With
                ' The panel stays in the variable after the If block, so later records of the same
                ' weekday are added to this same panel until the weekday changes.
                tc_7Day_Report_Folder_Container.Controls.Add(panel_7Day_Report_Folder_Container)

            End If

            ' Each record, including the first of a group, gets its own inner table, added to the
            ' panel of the current group.
            table_7Day_Report = New Table
            With table_7Day_Report
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            ' This is safe to reach on the first pass only because the -1 start value forces the
            ' header branch, which creates the panel, before this line.
            panel_7Day_Report_Folder_Container.Controls.Add(table_7Day_Report)

            ' Declare the table row variable
            tr_7Day_Report = New TableRow
            table_7Day_Report.Controls.Add(tr_7Day_Report)

            ' +++++++++++++++++++++++++++++++++++++++++++++++
            ' COLUMN 1: Virtual Journel Metadata Section
            ' +++++++++++++++++++++++++++++++++++++++++++++++
            ' Declare the table column variable
            tc_7Day_Report = New TableCell
            With tc_7Day_Report
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "85%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, "White")
                .VerticalAlign = VerticalAlign.Middle
                ' Uses the global record index, so shading continues across group boundaries; for
                ' example if one group ends at record 2 (grey), the next group starts at record 3
                ' (black).
                If i Mod 2 = 0 Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_EvenRow)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_OddRow)
                End If
            End With
            tr_7Day_Report.Controls.Add(tc_7Day_Report)

            ' Insert the landing page URL FQDN into a hyperlink
            Dim hyp_Crawler_Report_Landing_Page As New HyperLink
            With hyp_Crawler_Report_Landing_Page
                .CssClass = CssStyle_PageLinks
                .Target = "_Blank"
                ' The link text is HTML-encoded here because HyperLink renders its Text without
                ' encoding, while the tooltip and address are passed as they are to the control.
                .Text = HttpUtility.HtmlEncode(virtualJournel_7DayResults(i).LandingPage)
                .ToolTip = "Go to " & virtualJournel_7DayResults(i).LandingPage
                ' The landing page value is used directly as the link target; opening it in a new
                ' window follows from the _Blank target.
                .NavigateUrl = virtualJournel_7DayResults(i).LandingPage
                .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
            End With
            tc_7Day_Report.Controls.Add(hyp_Crawler_Report_Landing_Page)

            ' +++++++++++++++++++++++++++++++++++++++++++++++
            ' COLUMN 2: Day of Week Section
            ' +++++++++++++++++++++++++++++++++++++++++++++++

            tc_7Day_Report = New TableCell
            With tc_7Day_Report
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "15%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                .VerticalAlign = VerticalAlign.Middle
                If i Mod 2 = 0 Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_EvenRow)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_OddRow)
                End If
            End With
            tr_7Day_Report.Controls.Add(tc_7Day_Report)

            ' Day of Week Label
            Dim lbl_7Day_VJ_CD_DocumtUpdtDate As New Label
            With lbl_7Day_VJ_CD_DocumtUpdtDate
                .CssClass = CssStyle_Text '"labelSmall"
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.85em")
                ' Repeats the weekday name of the current record, taken from the Select above.
                .Text = v_Scratchpad_DayNumberAsDayOfWeek
            End With
            tc_7Day_Report.Controls.Add(lbl_7Day_VJ_CD_DocumtUpdtDate)

            ' +++++++++++++++++++++++++++++++++++++++++++++++
            ' ROW 2: Data Section Row
            ' +++++++++++++++++++++++++++++++++++++++++++++++
            tr_7Day_Report = New TableRow
            table_7Day_Report.Controls.Add(tr_7Day_Report)

            ' The detail row spans both columns and holds the record's visit details as raw HTML.
            tc_7Day_Report = New TableCell
            With tc_7Day_Report
                .CssClass = CssStyle_Text
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "42px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                ' Black is only the starting value; the alternating colour added for the same
                ' style key after the text sets the background that is rendered.
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .VerticalAlign = VerticalAlign.Top
                ' Assign the message content to the table cell's text control
                tc_7Day_Report.Text = "[" & _
                    CStr(virtualJournel_7DayResults(i).VisitDate) & " - " & virtualJournel_7DayResults(i).VisitTime.TimeOfDay.ToString() & _
                    ", " & "<span style=""color: Orange;"">" & HttpUtility.HtmlEncode(virtualJournel_7DayResults(i).BotName) & "</span>" & _
                    ": " & _
                    "<a href=""" & HttpUtility.HtmlAttributeEncode(virtualJournel_7DayResults(i).BotHelpUrl) & """ target=""_blank"" class=""" & CssStyle_PageLinks & """ style=""color: white; text-decoration: underline;"">" & _
                    HttpUtility.HtmlEncode(virtualJournel_7DayResults(i).BotNameVersion) & "</a>" & _
                    ", " & _
                    "<span style=""color: " & Text_FontColor & ";"">" & _
                    "(" & HttpUtility.HtmlEncode(virtualJournel_7DayResults(i).SourceIPAddress) & ")" & _
                    ", " & _
                    "</span>" & _
                    "<br />" & _
                    "<span style=""color:  " & _
                        Text_FontColor & ";"">" & _
                    HttpUtility.HtmlEncode(virtualJournel_7DayResults(i).RawData) & _
                    "]" & _
                    "</span>"
                ' Same even and odd index rule as the two cells above, so all three cells of a
                ' record share one shade.
                If i Mod 2 = 0 Then
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_EvenRow)
                Else
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, col_OddRow)
                End If
            End With
            ' The detail row is added after its text is set. TableCell renders Text without
            ' encoding, which is why each record field above passes through HtmlEncode or
            ' HtmlAttributeEncode, while the colour and CSS class values are inserted as they are.
            tr_7Day_Report.Controls.Add(tc_7Day_Report)


        Next


        ' ****************************************************************
        ' End Virtual Journel 7-Day Report
        ' ****************************************************************

        '---
        '--- End Generate 7-Day Virtual Journel Data Rows
        '---
        virtualJournel = Nothing


    End Sub

    ''' <summary>
    ''' Generates the HKB_File_RobotsTxt section of the report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub module_HKB_File_RobotsTxt()

        ' *** Start Dynamic Script Injection ***
        Dim cs As ClientScriptManager = Page.ClientScript
        ' Needed only to build the help icon's web resource URL below.
        Dim t As Type = Me.GetType

        Dim v_ServerHostingDomain As String         ' Scratch pad to store version text

        ' Get the application root URL 
        v_ServerHostingDomain = CStr(Context.Request.Url.Host.ToLower)

        ' *** End Dynamic Script Injection ***

        ' Build the report section header ------------------------------------------------

        ' Declare the table column variables
        Dim tc_Header As TableCell
        Dim tc_Header_Right As TableCell

        ' Declare the image control to store the help icon for the report Data container
        Dim img_Help As Image
        Dim lbl_Title As Label

        ' Captured once so both date values in this method come from the same moment.
        Dim v_ServerSystemDate As DateTime = Date.Now             ' Store the server computer system date
        ' Formatting the date and parsing it back removes the time part, leaving midnight of the
        ' server's current date.
        Dim v_ServerSystemDateInSQL As DateTime = CDate(v_ServerSystemDate.ToString("yyyy-MM-dd"))

        ' ::PROCESSING::
        ' Add teh report section header                
        panel_HKB_RobotsTxt = New Panel
        ' A fixed 650 by 600 pixel box with a vertical scroll bar, so long file contents scroll
        ' inside the report instead of stretching the page.
        With panel_HKB_RobotsTxt
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Height, "600px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            ' Only vertical scrolling is turned on; content wider than the panel is not given a
            ' horizontal scroll bar by this setting.
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' The panel goes into the shared data container cell, so it appears after any content
        ' already added to that cell.
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_HKB_RobotsTxt)
        ' *****************************************
        '+ Create the header table
        Dim table_HKB_RobotsTxt_Header As Table
        table_HKB_RobotsTxt_Header = New Table
        With table_HKB_RobotsTxt_Header
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        ' The header table is the panel's first child, so the title row stays above the file
        ' contents.
        panel_HKB_RobotsTxt.Controls.Add(table_HKB_RobotsTxt_Header)

        ' Create the 1st Render Header row
        Dim tr_HKB_RobotsTxt_Header As New TableRow
        table_HKB_RobotsTxt_Header.Controls.Add(tr_HKB_RobotsTxt_Header)

        '############
        tc_Header = New TableCell
        With tc_Header
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "80%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tr_HKB_RobotsTxt_Header.Controls.Add(tc_Header)


        '--- Insert the section title
        lbl_Title = New Label
        With lbl_Title
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Robots.txt File Contents "
        End With
        tc_Header.Controls.Add(lbl_Title)


        ' Create the right header cell
        tc_Header_Right = New TableCell
        With tc_Header_Right
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "20%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        ' The right header cell is added empty; the help icon below goes into the left cell next
        ' to the title.
        tr_HKB_RobotsTxt_Header.Controls.Add(tc_Header_Right)


        ' Assign the report section help icon
        img_Help = New Image
        With img_Help
            ' Prefixed with this control's ID so the icon id stays distinct from the sitemap
            ' section's help icon.
            .ID = Me.ID & "_Crawlers_Report_File_RobotsTxt"
            ' The help image must be embedded under this resource name for the URL to resolve.
            .ImageUrl = cs.GetWebResourceUrl(t, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
        End With
        ' Added after the title label, so the icon renders to the right of the title text.
        tc_Header.Controls.Add(img_Help)

        ' HKB_Robots.txt row
        Dim tr_HKB_RobotsTxt_Rows As New TableRow
        table_HKB_RobotsTxt_Header.Controls.Add(tr_HKB_RobotsTxt_Rows)

        ' Robots.txt file contents container
        td_HKB_CR_RobotsTxt_Report_Container = New TableCell
        ' Kept in a class field rather than a local so generate_HKB_File_RobotsTxt can add the
        ' file table to it; that method will fail or add to the wrong cell if this method has not
        ' run first.
        With td_HKB_CR_RobotsTxt_Report_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        ' Completes the section; the cell stays empty until generate_HKB_File_RobotsTxt fills it.
        tr_HKB_RobotsTxt_Rows.Controls.Add(td_HKB_CR_RobotsTxt_Report_Container)


    End Sub

    ''' <summary>
    ''' Generates the RobotsTxt File Contents
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub generate_HKB_File_RobotsTxt()

        ' Builds one white, single-cell table with monospace text inside the cell created by
        ' module_HKB_File_RobotsTxt.
        Dim table_HKB_File_RobotsTxt As Table

        ' Declare the table row variable
        Dim tr_HKB_File_RobotsTxt As TableRow

        ' Declare the table cell variable
        Dim tc_HKB_File_RobotsTxt As TableCell

        ' Generate the report
        table_HKB_File_RobotsTxt = New Table
        ' Container table properties
        With table_HKB_File_RobotsTxt
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(255,255,255)")
            .Style.Add(HtmlTextWriterStyle.Margin, "3px")
            .Attributes.Add("border", "0")
        End With
        ' Depends on td_HKB_CR_RobotsTxt_Report_Container having been set by
        ' module_HKB_File_RobotsTxt earlier.
        td_HKB_CR_RobotsTxt_Report_Container.Controls.Add(table_HKB_File_RobotsTxt)

        tr_HKB_File_RobotsTxt = New TableRow
        table_HKB_File_RobotsTxt.Controls.Add(tr_HKB_File_RobotsTxt)

        tc_HKB_File_RobotsTxt = New TableCell
        With tc_HKB_File_RobotsTxt
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(255,255,255)")
            .VerticalAlign = VerticalAlign.Top
            ' Monospace keeps the directive lines of the file aligned as they appear in the file.
            .Style.Add(HtmlTextWriterStyle.FontFamily, "monospace")
            .Style.Add(HtmlTextWriterStyle.FontSize, "1.1em")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "600")
        End With
        tr_HKB_File_RobotsTxt.Controls.Add(tc_HKB_File_RobotsTxt)

        ' Create the literal control object and pass for formatting
        lit_RobotsTxt = New LiteralControl
        ' The literal is created with no text and kept in the lit_RobotsTxt field; whatever Text
        ' is assigned to that field before rendering is what appears in the cell, and
        ' LiteralControl writes it out without HTML encoding.
        With lit_RobotsTxt
        End With
        ' The literal is the cell's only child, so the cell shows nothing but the file text.
        tc_HKB_File_RobotsTxt.Controls.Add(lit_RobotsTxt)

    End Sub

    ''' <summary>
    ''' Generates the HKB_File_SitemapXml section of the report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub module_HKB_File_SitemapXml()

        ' *** Start Dynamic Script Injection ***
        Dim cs As ClientScriptManager = Page.ClientScript
        ' Used only to build the help icon's web resource URL.
        Dim t As Type = Me.GetType

        ' Holds the request host name in lower case.
        Dim v_ServerHostingDomain As String         ' Scratch pad to store version text

        ' Get the application root URL 
        v_ServerHostingDomain = CStr(Context.Request.Url.Host.ToLower)

        ' *** End Dynamic Script Injection ***


        ' Build the report section header ------------------------------------------------

        ' Declare the table column variables
        Dim tc_Header As TableCell
        Dim tc_Header_Right As TableCell

        ' Declare the image control to store the help icon for the report Data container
        Dim img_Help As Image
        Dim lbl_Title As Label

        Dim v_ServerSystemDate As DateTime = Date.Now             ' Store the server computer system date
        Dim v_ServerSystemDateInSQL As DateTime = CDate(v_ServerSystemDate.ToString("yyyy-MM-dd"))

        ' Same 650 by 600 pixel scrollable layout as the robots.txt panel, held in its own field
        ' so the two sections can exist side by side.
        panel_HKB_SitemapXml = New Panel
        With panel_HKB_SitemapXml
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Height, "600px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' Added to the same shared data container cell as the robots.txt panel; the order of the
        ' two module_ calls decides which section appears first.
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_HKB_SitemapXml)
        ' *****************************************
        '+ Create the header table
        Dim table_HKB_SitemapXml_Header As Table
        table_HKB_SitemapXml_Header = New Table
        With table_HKB_SitemapXml_Header
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        panel_HKB_SitemapXml.Controls.Add(table_HKB_SitemapXml_Header)

        ' Create the 1st Render Header row
        Dim tr_HKB_SitemapXml_Header As New TableRow
        table_HKB_SitemapXml_Header.Controls.Add(tr_HKB_SitemapXml_Header)

        '############
        tc_Header = New TableCell
        With tc_Header
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "80%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tr_HKB_SitemapXml_Header.Controls.Add(tc_Header)


        '--- Insert the section title
        lbl_Title = New Label
        With lbl_Title
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Sitemap.xml File Contents "
        End With
        tc_Header.Controls.Add(lbl_Title)


        ' Create the right header cell
        tc_Header_Right = New TableCell
        With tc_Header_Right
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "20%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        tr_HKB_SitemapXml_Header.Controls.Add(tc_Header_Right)


        ' Assign the report section help icon
        img_Help = New Image
        With img_Help
            ' Uses a different suffix from the robots.txt help icon so the two icons never share
            ' an id under the same control.
            .ID = Me.ID & "_Crawlers_Report_File_Sitemap"
            .ImageUrl = cs.GetWebResourceUrl(t, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
        End With
        ' Goes into the left header cell after the title, as in the robots.txt section; the right
        ' cell stays empty.
        tc_Header.Controls.Add(img_Help)

        ' HKB_SitemapXml row
        Dim tr_HKB_SitemapXml_Rows As New TableRow
        table_HKB_SitemapXml_Header.Controls.Add(tr_HKB_SitemapXml_Rows)

        ' Sitemap.xml file contents container
        td_HKB_CR_Sitemap_Report_Container = New TableCell
        ' Kept in a class field so generate_HKB_File_SitemapXml can add the file table to it after
        ' this method has run.
        With td_HKB_CR_Sitemap_Report_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        ' The sitemap container cell stays empty until generate_HKB_File_SitemapXml fills it.
        tr_HKB_SitemapXml_Rows.Controls.Add(td_HKB_CR_Sitemap_Report_Container)


    End Sub

    ''' <summary>
    ''' Generates the SitemapXml File Contents
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub generate_HKB_File_SitemapXml()

        ' Mirrors generate_HKB_File_RobotsTxt: one white, single-cell table inside the cell
        ' created by module_HKB_File_SitemapXml.
        Dim table_HKB_File_SitemapXml As Table

        ' Declare the table row variable
        Dim tr_HKB_File_SitemapXml As TableRow

        ' Declare the table cell variable
        Dim tc_HKB_File_SitemapXml As TableCell
        ' Generate the report
        table_HKB_File_SitemapXml = New Table
        ' Container table properties
        With table_HKB_File_SitemapXml
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(255,255,255)")
            .Style.Add(HtmlTextWriterStyle.Margin, "3px")
            .Attributes.Add("border", "0")
        End With
        ' Depends on module_HKB_File_SitemapXml having already set
        ' td_HKB_CR_Sitemap_Report_Container.
        td_HKB_CR_Sitemap_Report_Container.Controls.Add(table_HKB_File_SitemapXml)

        tr_HKB_File_SitemapXml = New TableRow
        table_HKB_File_SitemapXml.Controls.Add(tr_HKB_File_SitemapXml)

        tc_HKB_File_SitemapXml = New TableCell
        With tc_HKB_File_SitemapXml
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(255,255,255)")
            .VerticalAlign = VerticalAlign.Top
            ' Monospace keeps the nested element lines of the sitemap aligned as written.
            .Style.Add(HtmlTextWriterStyle.FontFamily, "monospace")
            .Style.Add(HtmlTextWriterStyle.FontSize, "1.1em")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "600")
        End With
        tr_HKB_File_SitemapXml.Controls.Add(tc_HKB_File_SitemapXml)

        ' Create the literal control object and pass for formatting
        lit_SitemapXml = New LiteralControl
        ' Created with no text; the Text later given to lit_SitemapXml is written out as it is, so
        ' any markup in it is rendered as HTML unless it has been encoded beforehand.
        With lit_SitemapXml
        End With
        ' The literal is the cell's only child, so the sitemap text fills the cell on its own.
        tc_HKB_File_SitemapXml.Controls.Add(lit_SitemapXml)

    End Sub

#End Region

End Class
End Namespace
