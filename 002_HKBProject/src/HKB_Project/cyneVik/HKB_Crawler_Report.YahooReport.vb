Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports cyneVik.CMS
Imports System.Web.UI.DataVisualization.Charting
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Web.Mail
Imports AlmeLia.cyneVik
Imports AlmeLia.cyneVik.IXROZA_Crawler_Report_Generate_SEO_ListOf_RequiredFixes

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Crawler_Report
    Inherits System.Web.UI.WebControls.WebControl

#Region "------------------------------------------ Module Declarations --------------------------------------------"
    ' Create Controls  - Modules


    ' Postback Declarations
    '-------- Search Boxes

    ' Report Containers

#End Region

#Region "----------------------------------------- Module Functions ------------------------------------------------"
#Region "------------------------------------------ Module: SBN_YAHOO --------------------------------------------"
    ''' <summary>
    ''' Builds one collapsible folder per crawler inside td_CR_SBN_YAHOO_Report_Container. That cell
    ''' must already exist and the control must sit on a Page, or this throws a
    ''' NullReferenceException. Each folder is a header row with the name, help link and an Open
    ''' toggle, then a hidden panel listing that crawler's visits.
    ''' </summary>
    Private Sub generate_HKB_Report_Yahoo_ByName()

        ' Create Clientscript Manager - Used to create Client-Side Scripts
        Dim cs As ClientScriptManager = Page.ClientScript
        ' GetWebResourceUrl resolves resource names against this type's assembly, so the png names
        ' used below must be embedded there under exactly those names.
        Dim cstype As Type = Me.GetType
        Dim HostName As String = HttpContext.Current.Request.Url.Host.ToLower
        Dim todayDate As Date = Date.Now.ToString("yyyy-MM-dd")

        ' Report_Count is read before create_Crawler_Statistics_Report fills the list. It sizes
        ' both the array and the outer loop.
        Dim crawlerStats As New HKB_Crawler_Report_Statistics_Yahoo
        Dim totalRecord_Count As Integer = crawlerStats.get_Report_Count()
        ' A VB array bound is the upper index, so this holds Report_Count + 1 slots. The loop
        ' below reads only indices 0 to Report_Count - 1.
        Dim crawlerStatistics_List(totalRecord_Count) As structure_CrawlerStatisitcs_Yahoo
        Dim records_Generated As Integer

        ' Record Statistics from each crawler
        records_Generated = crawlerStats.create_Crawler_Statistics_Report(crawlerStatistics_List, totalRecord_Count)

        ' Declaration of Folder Panel Container for Expand/Contract logic
        Dim folderContainer As Panel = Nothing

        ' Create as many instances as needed based on how many records were returned from query execution - crawlerStatistics_List
        For iCnt = 0 To totalRecord_Count - 1

            ' ----------------------------------- Folder Header Table --------------------------------------'
            ' Declarations
            Dim table_FolderHeader_Table As Table
            ' These locals are reassigned on each pass, so every crawler gets its own table, cells
            ' and panel rather than sharing controls.
            Dim tr_FolderHeader_Table_Row1 As TableRow
            Dim td_FolderHeader_Table_Row_Column_Left As TableCell
            Dim td_FolderHeader_Table_Row_Column_Center As TableCell
            Dim hyperlink_Bot_HelpUrl As HyperLink
            Dim td_FolderHeader_Table_Row_Column_Right As TableCell
            Dim label_ExpandIndicator As Label
            Dim image_Toggle_Indicator As System.Web.UI.WebControls.Image


            '======================================= Folder Header Table ==========================================
            '   Creation
            table_FolderHeader_Table = New Table
            With table_FolderHeader_Table
                ' Styling
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            '   Add to Control Tree
            td_CR_SBN_YAHOO_Report_Container.Controls.Add(table_FolderHeader_Table)


            '=------------------------------- Folder Header Table Row 1  --------------------------------------=
            '   Creation
            tr_FolderHeader_Table_Row1 = New TableRow
            '   Add to Control Tree
            table_FolderHeader_Table.Controls.Add(tr_FolderHeader_Table_Row1)


            '  Table Header ROW --> Column - Left
            '   Creation
            td_FolderHeader_Table_Row_Column_Left = New TableCell
            ' The id is written as a raw attribute with iCnt appended, so each crawler's cells get
            ' distinct browser ids, for example Left_0 and Left_1.
            With td_FolderHeader_Table_Row_Column_Left
                ' ID
                .Attributes.Add("id", "td_CR_SBN_YAHOO_Folder_Header_Left_" & iCnt.ToString)
                ' Styling
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
            End With
            '   Add to control Tree
            tr_FolderHeader_Table_Row1.Controls.Add(td_FolderHeader_Table_Row_Column_Left)

                ' This label gets a server ID built from Me.ID. The toggle targets below use raw
                ' id attributes with no such prefix instead.
                Dim label_Bot_NameVersion As Label
                label_Bot_NameVersion = New Label
                With label_Bot_NameVersion
                    ' ID
                    .ID = Me.ID & "_lbl_CR_SBN_FolderName_Yahoo_Field_" & iCnt.ToString
                    ' Styling
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                    ' Text
                    .Text = HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_NameVersion)
                    ' Attributes
                    .Attributes.Add("onclick", "expand_CS_SBN_Yahoo_FolderContainer('_panel_CR_SBN_YAHOO_Folder_Container_" + iCnt.ToString + "', '_lbl_CR_SBN_YAHOO_Slider_Field_" + iCnt.ToString + "', " + iCnt.ToString + ");")
                    .ToolTip() = "Click to show or hide these records"
                End With
                ' This label is the left click target; the arrow image in the right cell makes the
                ' same call, so either one toggles the same folder.
                td_FolderHeader_Table_Row_Column_Left.Controls.Add(label_Bot_NameVersion)

                ' Table Header ROW --> Column - Center
                '   Creation
                td_FolderHeader_Table_Row_Column_Center = New TableCell
                ' The three header cells are 30%, 55% and 15% wide, filling the row. The
                ' full-width rows below span all three.
                With td_FolderHeader_Table_Row_Column_Center
                    ' ID
                    .Attributes.Add("id", "td_CR_SBN_YAHOO_Folder_Header_Center_" & iCnt.ToString)
                    ' Styling
                    .Style.Add(HtmlTextWriterStyle.Width, "55%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                '   Add to control Tree
                tr_FolderHeader_Table_Row1.Controls.Add(td_FolderHeader_Table_Row_Column_Center)

                '  Table Header ROW --> Column - Center - HELP URL as hyperlink
                '   Creation
                hyperlink_Bot_HelpUrl = New HyperLink
                ' HyperLink writes Text as markup, which is why the displayed URL goes through
                ' HtmlEncode while NavigateUrl is assigned as is.
                With hyperlink_Bot_HelpUrl
                    ' Styling
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' Attributes
                    .NavigateUrl = crawlerStatistics_List(iCnt).Bot_HelpUrl
                    ' Text
                    .Text = HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_HelpUrl)
                    .ToolTip() = "Click to learn more about this crawler"
                End With
                td_FolderHeader_Table_Row_Column_Center.Controls.Add(hyperlink_Bot_HelpUrl)


                ' Table Header ROW --> Column - Right
                '   Creation
                td_FolderHeader_Table_Row_Column_Right = New TableCell
                With td_FolderHeader_Table_Row_Column_Right
                    ' ID
                    .Attributes.Add("id", "td_CR_SBN_YAHOO_Folder_Header_Right_" & iCnt.ToString)
                    ' Styling
                    .Style.Add(HtmlTextWriterStyle.Width, "15%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                '   Add to control Tree
                tr_FolderHeader_Table_Row1.Controls.Add(td_FolderHeader_Table_Row_Column_Right)

                ' Starts as "Open" because the folder panel starts hidden; the text and the
                ' panel's display state are meant to move together.
                label_ExpandIndicator = New Label
                With label_ExpandIndicator
                    ' ID
                    .Attributes.Add("id", "_lbl_CR_SBN_YAHOO_Slider_Field_" & iCnt.ToString)
                    ' Styling
                    .CssClass = "_expandText"
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Text = "Open"
                End With
                td_FolderHeader_Table_Row_Column_Right.Controls.Add(label_ExpandIndicator)

                image_Toggle_Indicator = New System.Web.UI.WebControls.Image
                With image_Toggle_Indicator
                    ' Styling
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                    ' Attributes
                    .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.slide_Down.png")
                    ' This must stay identical to the label's onclick so both targets act on the
                    ' same panel and indicator.
                    .Attributes.Add("onclick", "expand_CS_SBN_Yahoo_FolderContainer('_panel_CR_SBN_YAHOO_Folder_Container_" + iCnt.ToString + "', '_lbl_CR_SBN_YAHOO_Slider_Field_" + iCnt.ToString + "', " + iCnt.ToString + ");")
                    .ToolTip() = "Click to show or hide these records"
                End With
                td_FolderHeader_Table_Row_Column_Right.Controls.Add(image_Toggle_Indicator)
                '---------------------------------------| Table Header ROW -->

                Dim tr_FolderHeader_Table_Row2 As TableRow
                Dim td_FolderHeader_Table_Row2 As TableCell



                '=------------------------------- Folder Header Table Row 2  --------------------------------------=
                '   Creation
                tr_FolderHeader_Table_Row2 = New TableRow
                '   Add to Control Tree
                table_FolderHeader_Table.Controls.Add(tr_FolderHeader_Table_Row2)


                '  Table Header ROW --> Column - Full width
                '   Creation
                td_FolderHeader_Table_Row2 = New TableCell
                ' ColumnSpan 3 matches the three header cells above; this 5px black row separates
                ' the header from the folder body.
                With td_FolderHeader_Table_Row2
                    ' Styling
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                End With
                '   Add to control Tree
                tr_FolderHeader_Table_Row2.Controls.Add(td_FolderHeader_Table_Row2)
                '------------------------------------------------------- End of Folder Header Table ---------------------------------------------------------'


                ' ----------------------------------- Folder Container Table --------------------------------------'
                ' Declarations
                Dim tr_FolderContainer_Table_Row1 As TableRow
                Dim td_FolderContainer_Table_Row1 As TableCell


                '=------------------------------- Folder Container Table Row 3  --------------------------------------=
                '   Creation
                tr_FolderContainer_Table_Row1 = New TableRow
                '   Add to Control Tree
                table_FolderHeader_Table.Controls.Add(tr_FolderContainer_Table_Row1)


                '  Table Header ROW --> Column - Full width
                '   Creation
                td_FolderContainer_Table_Row1 = New TableCell
                ' Also spans the three header columns. It holds the panel, so the folder body
                ' lines up under the header at the same 625px width.
                With td_FolderContainer_Table_Row1
                    ' Styling
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                    .VerticalAlign = VerticalAlign.Top
                End With
                '   Add to control Tree
                tr_FolderContainer_Table_Row1.Controls.Add(td_FolderContainer_Table_Row1)


                ' ----------------------------------- Expandable Folder Container --------------------------------------'
                ' --> Create Panel Control for show/hide functionality
                folderContainer = New Panel

                ' The panel is rebuilt for each crawler and kept in folderContainer, so the visit
                ' tables below go into the current crawler's folder.
                With folderContainer
                    ' Create sub-instance prop of ID
                    .Attributes.Add("id", "_panel_CR_SBN_YAHOO_Folder_Container_" + iCnt.ToString)

                    ' Style
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    ' Folders render collapsed; only client script shows them. On a postback they
                    ' are rebuilt hidden again.
                    .Style.Add(HtmlTextWriterStyle.Display, "none")
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                End With

                ' Add to control tree
                td_FolderContainer_Table_Row1.Controls.Add(folderContainer)


                '========= END of FOLDER HEADER CONTAINER SECTION ===============

                '==================== POPULATE THE DYNAMIC DIV CONTAINER SECTION ==========================

                ' Test for Records
                If crawlerStatistics_List(iCnt).Bot_VisitData Is Nothing Then


                    ' ----------------------------------- Declare objects --------------------------------------'

                    ' Create Expanding Table Container for Folder_Data_Container
                    Dim table_Top_FolderDataContainer As Table
                    ' A Nothing visit array means no captures for this crawler. The folder then
                    ' holds a single "No records" line instead of visit tables.
                    Dim tr_Top_ExpandingTable As TableRow
                    Dim td_Top_ExpandingTable As TableCell
                    Dim html_NoDataRecordsFound As Label

                    ' ----------------------------------- Table Expanding Container (TOP) --------------------------------------'

                    ' Create Expanding Table Container for Folder_Data_Container
                    table_Top_FolderDataContainer = New Table
                    With table_Top_FolderDataContainer
                        ' Add Attributes
                        .CellSpacing = 0    ' Cell spacing is defined here - Improved IE7 compatibility
                        .CellPadding = 0    ' Cell Padding is defined here - Improved IE7 compatibility
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    ' Add to control tree
                    folderContainer.Controls.Add(table_Top_FolderDataContainer)

                    '-------------- TOP EXPANDABLE CONTAINER -------------------

                    ' Create instance of Folder_Data_Container TableRow 
                    tr_Top_ExpandingTable = New TableRow
                    ' Add to control tree
                    table_Top_FolderDataContainer.Controls.Add(tr_Top_ExpandingTable)

                    ' Create instance of Folder_Data_Container TableCell
                    td_Top_ExpandingTable = New TableCell
                    With td_Top_ExpandingTable
                        ' Add Style Properites
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                    End With
                    ' Add Cell to Row
                    tr_Top_ExpandingTable.Controls.Add(td_Top_ExpandingTable)

                    html_NoDataRecordsFound = New Label
                    With html_NoDataRecordsFound
                        ' Add Attributes
                        .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        ' Add Text
                        .Text = "No records have been recorded yet"
                    End With
                    ' Add to control tree
                    td_Top_ExpandingTable.Controls.Add(html_NoDataRecordsFound)

                    '     BLANK - No Records 

                Else      'Datarow of crawlerStatistics_List(iCnt) is not null

                    '  START hot spot to add subsequent table records

                    ' ------------------------------------------ Table Expanding Container Row --------------------------------------------'

                    For cnt1 = 0 To crawlerStatistics_List(iCnt).Bot_VisitData.Length - 1

                        ' Check for PageCount other than Zero (0)
                        If crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).PageCount <> 0 Then

                            ' Declare Objects
                            Dim table_FolderContainerDataContainer As Table
                            ' Entries with a PageCount of 0 are skipped. A non-null array that has only
                            ' those entries leaves the folder empty, without the no-records line.
                            ' Each shown visit gets its own two-row table.
                            Dim tr_FolderContainerDataContainer_Row1 As TableRow
                            Dim td_FolderContainerDataContainer_Row1_Cell1 As TableCell
                            Dim td_FolderContainerDataContainer_Row1_Cell2 As TableCell
                            Dim hyperlink_LandingPage As HyperLink
                            Dim tr_FolderContainerDataContainer_Row2 As TableRow
                            Dim td_FolderContainerDataContainer_Row2_Cell1 As TableCell

                            ' Create Expanding Table Folder Container for FolderDataContainer
                            table_FolderContainerDataContainer = New Table
                            With table_FolderContainerDataContainer
                                ' Add Attributes
                                .CellSpacing = 0       ' Cell spacing is defined here - Improved IE7 compatibility
                                .CellPadding = 0       ' Cell Padding is defined here - Improved IE7 compatibility
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                .Attributes.Add("border", "0")
                            End With
                            ' Add to control tree
                            folderContainer.Controls.Add(table_FolderContainerDataContainer)


                            '-----------------------( EXPANDING CONTAINER ROW fopr FIELD RECORDS [LEFT and RIGHT]  )-------------------

                            ' Create instance of TABLE ROW object 
                            tr_FolderContainerDataContainer_Row1 = New TableRow
                            ' Add to control tree
                            table_FolderContainerDataContainer.Controls.Add(tr_FolderContainerDataContainer_Row1)

                            ''' Create instance of TABLE cell object - LEFT
                            td_FolderContainerDataContainer_Row1_Cell1 = New TableCell
                            With td_FolderContainerDataContainer_Row1_Cell1

                                ' Add Style Properites
                                .ColumnSpan = 2
                                .Style.Add(HtmlTextWriterStyle.Width, "90%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                            End With
                            ' Add Cell to Row
                            tr_FolderContainerDataContainer_Row1.Controls.Add(td_FolderContainerDataContainer_Row1_Cell1)

                            hyperlink_LandingPage = New HyperLink
                            With hyperlink_LandingPage
                                ' Add Attributes
                                .CssClass = CssStyle_PageLinks

                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

                                ' Add URL
                                .NavigateUrl = crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).LandingPage
                                ' Add text
                                .Text = HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).LandingPage)
                                ' Opens the landing page in a new window so the report page stays
                                ' where it is.
                                .Target = "_blank"
                            End With
                            ' Add to Control Tree
                            td_FolderContainerDataContainer_Row1_Cell1.Controls.Add(hyperlink_LandingPage)


                            ''' Create instance of TABLE cell object - RIGHT
                            td_FolderContainerDataContainer_Row1_Cell2 = New TableCell
                            With td_FolderContainerDataContainer_Row1_Cell2
                                .CssClass = CssStyle_Text
                                ' Add Style Properites
                                .Style.Add(HtmlTextWriterStyle.Width, "10%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                                ' Style.Add replaces an existing key, so the later BackgroundColor
                                ' wins. The cell renders with rgb(50,50,50), not Black.
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                                ' Only nonzero counts reach here, so the Else branch is taken just
                                ' for negative counts, which display as "0". "#,###" groups
                                ' thousands, e.g. 1234567 becomes "1,234,567". That format yields
                                ' an empty string for 0, hence the literal.
                                If crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).PageCount > 0 Then
                                    .Text = String.Format("{0:#,###}", crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).PageCount)
                                Else
                                    .Text = "0"
                                End If

                            End With
                            ' Add Cell to Row
                            tr_FolderContainerDataContainer_Row1.Controls.Add(td_FolderContainerDataContainer_Row1_Cell2)


                            ' --------------------- row - Expandng Table Container - Row 1 [Message line 01]  ---------------------------------------'

                            ' Create instance of TABLE ROW object 
                            tr_FolderContainerDataContainer_Row2 = New TableRow
                            ' Add to control tree
                            table_FolderContainerDataContainer.Controls.Add(tr_FolderContainerDataContainer_Row2)

                            ''' Create instance of TABLE cell object - LEFT
                            td_FolderContainerDataContainer_Row2_Cell1 = New TableCell
                            With td_FolderContainerDataContainer_Row2_Cell1
                                .CssClass = CssStyle_Text
                                ' Add Style Properites
                                .ColumnSpan = 3
                                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                                .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.Padding, "8px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

                                ' Cell Text is written as raw HTML, so these span tags render as
                                ' styling. The line reads: crawler name in orange, then [date:
                                ' time, (address), frequency], a line break, then the captured raw
                                ' data in white.
                                .Text = "<span style=""color: DarkOrange;"">" & HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_NameVersion) & "</span>" & " [<span style=""color: " & Text_FontColor & ";"" >" & crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).VisitDate & ": " & crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).VisitTime & "</span>, (" & HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).SourceIPAddress) & "), <span style=""color: DarkOrange;"">" & crawlerStatistics_List(iCnt).Bot_Frequency & " </span>]<br /> <span style=""color: white;"">" & HttpUtility.HtmlEncode(crawlerStatistics_List(iCnt).Bot_VisitData(cnt1).RawData) & "</span>"

                            End With
                            ' Add Cell to Row
                            tr_FolderContainerDataContainer_Row2.Controls.Add(td_FolderContainerDataContainer_Row2_Cell1)
                        End If
                    Next


                End If   'if/else for DataContent test

            Next

        ' Set Release
        crawlerStats = Nothing

    End Sub
#End Region

#Region "------------------------------------------ Module: 7day Report Journel --------------------------------------------"
    ''' <summary>
    ''' Builds the 800px scrolling panel for the seven-day journal inside
    ''' td_HKB_Report_Container_Data_Container. That cell must already exist. It creates the
    ''' header row (title, help icon, "Day") and an empty spanning cell for the journal entries.
    ''' </summary>
    Private Sub module_HKB_Report_7Day_Journel()

        ' Create Clientscript Manager - Used to create Client-Side Scripts
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstype As Type = Me.GetType
        Dim HostName As String = HttpContext.Current.Request.Url.Host.ToLower
        Dim todayDate As Date = Date.Now.ToString("yyyy-MM-dd")

        ' Panel Container for Report Script
        panel_CrawlerReport_7DayReport = New Panel
        With panel_CrawlerReport_7DayReport
            ' The fixed height plus vertical scrollbars keeps a long week of entries inside 800px
            ' instead of stretching the page.
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' Add to Control Tree
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_7DayReport)

        ' Declarations
        Dim table_7DayReport_Header As Table
        Dim td_7DayReport_Header_TextTitle As TableCell
        Dim label_7DayReportHeaderTextTitle As Label
        Dim image_7DayReportTitleHelpIcon As System.Web.UI.WebControls.Image
        Dim td_7DayReport_Header_TotalPages As TableCell
        Dim tr_7DayReport_Header_Row1 As TableRow

        '-----------------------||--- Report Header Container  ---||--------------------'
        '   Creation
        table_7DayReport_Header = New Table
        With table_7DayReport_Header
            ' Styling
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            ' Attributes
            .Attributes.Add("border", "0")
        End With
        ' Add to control tree
        panel_CrawlerReport_7DayReport.Controls.Add(table_7DayReport_Header)


        ''' ----------------------------------- Table Row Main --------------------------------------'

        ' Create instance of Folder_Data_Container TableRow 
        tr_7DayReport_Header_Row1 = New TableRow
        ' Add to control tree
        table_7DayReport_Header.Controls.Add(tr_7DayReport_Header_Row1)

        '-------------- Report Header Title :: Text and Help Desk ---------------' 
        '   Creation
        td_7DayReport_Header_TextTitle = New TableCell
        With td_7DayReport_Header_TextTitle
            ' Styling
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "80%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .VerticalAlign = VerticalAlign.Middle
        End With
        ' Add to control tree
        tr_7DayReport_Header_Row1.Controls.Add(td_7DayReport_Header_TextTitle)

        label_7DayReportHeaderTextTitle = New Label
        With label_7DayReportHeaderTextTitle
            ' Styling
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "7 Day Crawler Capture Journel"
        End With
        td_7DayReport_Header_TextTitle.Controls.Add(label_7DayReportHeaderTextTitle)

        ' Icon: ICON - Help icon - Header Title
        image_7DayReportTitleHelpIcon = New System.Web.UI.WebControls.Image
        With image_7DayReportTitleHelpIcon
            ' ID
            .ID = Me.ID & "_Crawlers_Report_Statistics_7Day_HelpIcon"
            ' Styling
            .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_7DayReport_Header_TextTitle.Controls.Add(image_7DayReportTitleHelpIcon)

        '----------- REPORT HEADER :: TOTAL PAGES, TOTAL HITS   --------------'
        ' Creation
        td_7DayReport_Header_TotalPages = New TableCell
        With td_7DayReport_Header_TotalPages
            ' Styling
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "20%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

            .VerticalAlign = VerticalAlign.Middle
            ' The right header cell is 20% of the row beside the 80% title cell. The container row
            ' below spans both.
            .Text = "Day"
        End With
        ' Add to control tree
        tr_7DayReport_Header_Row1.Controls.Add(td_7DayReport_Header_TotalPages)


        '' Declarations
        Dim tr_7DayReport_Header_Row2 As TableRow
        ''''Creation
        tr_7DayReport_Header_Row2 = New TableRow
        '' Add to control tree
        table_7DayReport_Header.Controls.Add(tr_7DayReport_Header_Row2)

        ' * WebControl * ' declaration - method scope
        td_CR_VJ_7Day_Report_Container = New TableCell
        ' Kept in a field rather than a local so the journal content cell stays reachable after
        ' this method; here it is only created and left empty.
        With td_CR_VJ_7Day_Report_Container
            ' Styling
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        '   Add to control Tree
        tr_7DayReport_Header_Row2.Controls.Add(td_CR_VJ_7Day_Report_Container)

    End Sub
#End Region
#End Region

End Class
End Namespace
