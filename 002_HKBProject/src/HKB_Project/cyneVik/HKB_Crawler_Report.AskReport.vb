Imports System.Web.UI

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Crawler_Report
        Inherits System.Web.UI.WebControls.WebControl

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        'Crawler - SBN - Reports - Ask
        Private Sub generate_HKB_Report_Ask_ByName()
            ' The client script manager and the runtime type are used together further down only
            ' to build the web-resource URL for the expand arrow image.
            Dim objCS As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim tp_Type As Type = Me.GetType
            ' Holds the current crawler's collapsible panel. It is replaced with a new Panel on
            ' each pass of the crawler loop, so after the loop it refers only to the last folder.
            Dim folder_Visit_Control As Web.UI.WebControls.Panel = Nothing
            Dim querystring_HostName As String

            querystring_HostName = System.Web.HttpContext.Current.Request.Url.Host.ToLower ' Requesting server name
            Dim dt_CurrentDate As DateTime = DateTime.Now.ToString("yyyy-MM-dd")

            ' The two calls on obj_Bots must run in this order, because the count sizes the array
            ' that create_Crawler_Statistics_Report then fills.
            Dim obj_Bots As New HKB_Crawler_Report_Statistics_Ask
            'Show all the bots from the system
            Dim bot_Next_Ctr As Integer
            Dim bot_Dim_Ctr As Integer = obj_Bots.get_Report_Count() 'Returns the number of Crawlers in the database
            ' A VB array declaration takes an upper bound, not a length, so this gives bot_Dim_Ctr
            ' + 1 slots. A count of 4 gives indices 0 to 4, and the loop below reads only 0 to 3.
            ' A count of 0 gives a single slot and renders no folders.
            Dim bot_Control(bot_Dim_Ctr) As structure_CrawlerStatisitcs_Ask
            ' The folder loop below is bounded by bot_Dim_Ctr rather than by the value this call
            ' returns.
            Dim bot_Counted As Integer = obj_Bots.create_Crawler_Statistics_Report(bot_Control, bot_Dim_Ctr)

            ' One folder per crawler. With a count of 0 the range is 0 To -1, so the body never
            ' runs.
            For bot_Next_Ctr = 0 To (bot_Dim_Ctr - 1)

                ' Each crawler gets its own three-row table: a header, a 5px divider and a hidden
                ' body. These tables are appended to the shared report cell in crawler order. The
                ' 625px width matches the data cell, the panel and the visit tables, so header and
                ' body line up.
                Dim table_Crawler_Folder_Container As New Web.UI.WebControls.Table
                With table_Crawler_Folder_Container
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                ' td_CR_SBN_ASK_Report_Container is not assigned in this method, so it must
                ' already hold a cell before this runs, or this Controls.Add throws.
                td_CR_SBN_ASK_Report_Container.Controls.Add(table_Crawler_Folder_Container)

                'Table and Table Row 
                Dim tRow_CrawlerFolder_Header As New Web.UI.WebControls.TableRow
                table_Crawler_Folder_Container.Controls.Add(tRow_CrawlerFolder_Header)
                'Table and Cell - Expand Collapse Panel 
                Dim tCell_Crawler_Header_Left As New Web.UI.WebControls.TableCell
                With tCell_Crawler_Header_Left
                    ' The index suffix keeps each header cell's id unique across folders; the
                    ' center and right cells follow the same pattern.
                    .Attributes.Add("id", "td_CR_SBN_ASK_Folder_Header_Left_" & bot_Next_Ctr.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, "30%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tRow_CrawlerFolder_Header.Controls.Add(tCell_Crawler_Header_Left)

                Dim lbl_CrawlerFolder_Name As New Web.UI.WebControls.Label
                With lbl_CrawlerFolder_Name
                    ' Prefixing with Me.ID and suffixing with the index gives each folder's name
                    ' label a distinct server ID under this control.
                    .ID = Me.ID & "_lbl_CR_SBN_FolderName_Ask_Field_" & bot_Next_Ctr.ToString()
                    .CssClass = Me.CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                    ' A Label writes its Text without encoding, so the crawler name is encoded
                    ' here before display.
                    .Text = System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_NameVersion)
                    ' Both ids passed to the script are literal strings. They must match the id
                    ' attributes set on the slider label and on the folder panel for the same
                    ' index. Those ids are set through Attributes, so they render without a
                    ' naming-container prefix. The third argument is the folder index.
                    .Attributes.Add("onclick", "expand_CS_SBN_Ask_FolderContainer('_panel_CR_SBN_ASK_Folder_Container_" & bot_Next_Ctr.ToString() & "', '_lbl_CR_SBN_ASK_Slider_Field_" & bot_Next_Ctr.ToString() & "', " & bot_Next_Ctr.ToString() & ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                tCell_Crawler_Header_Left.Controls.Add(lbl_CrawlerFolder_Name)


                Dim tCell_Crawler_Header_Center As New Web.UI.WebControls.TableCell
                With tCell_Crawler_Header_Center
                    .Attributes.Add("id", "td_CR_SBN_ASK_Folder_Header_Center_" & bot_Next_Ctr.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, "55%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tRow_CrawlerFolder_Header.Controls.Add(tCell_Crawler_Header_Center)

                Dim hLink_CrawlerFolder_URLSource As New Web.UI.WebControls.HyperLink
                With hLink_CrawlerFolder_URLSource
                    .CssClass = Me.CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' The link target and its visible text are both the crawler's help URL as
                    ' returned in the report array.
                    .NavigateUrl = bot_Control(bot_Next_Ctr).Bot_HelpUrl
                    .Text = bot_Control(bot_Next_Ctr).Bot_HelpUrl
                    .ToolTip = "Click to learn more about this crawler"
                End With
                tCell_Crawler_Header_Center.Controls.Add(hLink_CrawlerFolder_URLSource)

                Dim tCell_Crawler_Header_Right As New Web.UI.WebControls.TableCell
                With tCell_Crawler_Header_Right
                    .Attributes.Add("id", "td_CR_SBN_ASK_Folder_Header_Right_" & bot_Next_Ctr.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, "15%")
                    .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                End With
                tRow_CrawlerFolder_Header.Controls.Add(tCell_Crawler_Header_Right)

                Dim lbl_CrawlerFolder_ExpandText As New Web.UI.WebControls.Label
                With lbl_CrawlerFolder_ExpandText
                    ' This literal id is the second argument of both onclick handlers in this
                    ' header, so its index suffix must stay in step with theirs.
                    .Attributes.Add("id", "_lbl_CR_SBN_ASK_Slider_Field_" & bot_Next_Ctr.ToString())
                    .CssClass = "_expandText"
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' Every folder body is rendered hidden, so the caption starts as Open to match
                    ' that collapsed state.
                    .Text = "Open"
                End With
                tCell_Crawler_Header_Right.Controls.Add(lbl_CrawlerFolder_ExpandText)

                Dim img_CrawlerFolder_Expand_Collapse As New Web.UI.WebControls.Image
                With img_CrawlerFolder_Expand_Collapse
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                    ' GetWebResourceUrl resolves the name against the assembly of tp_Type, which
                    ' is the runtime type. The image must be embedded there under exactly this
                    ' resource name.
                    .ImageUrl = objCS.GetWebResourceUrl(tp_Type, "HKB_Project.slide_Down.png")
                    ' Same handler and arguments as the name label, so clicking either the name or
                    ' the arrow toggles the same folder.
                    .Attributes.Add("onclick", "expand_CS_SBN_Ask_FolderContainer('_panel_CR_SBN_ASK_Folder_Container_" & bot_Next_Ctr.ToString() & "', '_lbl_CR_SBN_ASK_Slider_Field_" & bot_Next_Ctr.ToString() & "', " & bot_Next_Ctr.ToString() & ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                tCell_Crawler_Header_Right.Controls.Add(img_CrawlerFolder_Expand_Collapse)

                'Table and Table Row - BLANK SPACER -
                Dim tRow_CrawlerFolder_Data_Spacer As New Web.UI.WebControls.TableRow
                ' Rows are added in the order header, divider, body, and they render in that
                ' order.
                table_Crawler_Folder_Container.Controls.Add(tRow_CrawlerFolder_Data_Spacer)
                Dim tCell_Crawler_Data_Spacer As New Web.UI.WebControls.TableCell
                With tCell_Crawler_Data_Spacer
                    ' Spanning three columns covers the 30%, 55% and 15% header cells, so the
                    ' divider runs the full folder width.
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                End With
                tRow_CrawlerFolder_Data_Spacer.Controls.Add(tCell_Crawler_Data_Spacer)
                '---------------------------------------------------------------------------------------
                'Table and Table Row
                Dim tRow_CrawlerFolder_Data_Container As New Web.UI.WebControls.TableRow
                table_Crawler_Folder_Container.Controls.Add(tRow_CrawlerFolder_Data_Container)
                'Table and Cell - Data Container
                Dim tCell_Crawler_Data_Container As New Web.UI.WebControls.TableCell
                With tCell_Crawler_Data_Container
                    ' Also spans the three header columns, so the visit panel gets the full 625px
                    ' folder width.
                    .ColumnSpan = 3
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                    .VerticalAlign = WebControls.VerticalAlign.Top
                End With
                tRow_CrawlerFolder_Data_Container.Controls.Add(tCell_Crawler_Data_Container)

                'Table and Cell -Container - Expand Collapse Panel 
                folder_Visit_Control = New Web.UI.WebControls.Panel
                With folder_Visit_Control
                    ' The onclick handlers look up this id. Changing it without changing both
                    ' onclick strings breaks the toggle for this folder.
                    .Attributes.Add("id", "_panel_CR_SBN_ASK_Folder_Container_" & bot_Next_Ctr.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    ' The body is hidden when rendered, and nothing in this method shows it.
                    .Style.Add(HtmlTextWriterStyle.Display, "none")
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                End With
                tCell_Crawler_Data_Container.Controls.Add(folder_Visit_Control)

                'Loop through the visits recorded for this crawler
                If bot_Control(bot_Next_Ctr).Bot_VisitData Is Nothing Then
                    ' The placeholder uses the same 625px borderless table layout as a real visit
                    ' record, so it fills the panel the same way.
                    Dim table_Folder_Visit_Item_Container As New Web.UI.WebControls.Table
                    With table_Folder_Visit_Item_Container
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    folder_Visit_Control.Controls.Add(table_Folder_Visit_Item_Container)

                    'Table and Table Row 
                    Dim tRow_Folder_Visit_Item As New Web.UI.WebControls.TableRow
                    table_Folder_Visit_Item_Container.Controls.Add(tRow_Folder_Visit_Item)
                    Dim tCell_Folder_Visit_Item As New Web.UI.WebControls.TableCell
                    With tCell_Folder_Visit_Item
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                    End With
                    tRow_Folder_Visit_Item.Controls.Add(tCell_Folder_Visit_Item)

                    Dim lbl_Folder_Visit_Item As New Web.UI.WebControls.Label
                    With lbl_Folder_Visit_Item
                        .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Text = "No records have been recorded yet"
                    End With
                    tCell_Folder_Visit_Item.Controls.Add(lbl_Folder_Visit_Item)

                Else

                    ' Each visit record that passes the count test gets its own small table,
                    ' appended to the folder panel in array order.
                    For crawleir_Visit_Ctr As Integer = 0 To bot_Control(bot_Next_Ctr).Bot_VisitData.Length - 1

                        ' Comparing with Nothing tests a numeric PageCount against its default of
                        ' 0, so visits with a zero count get no table at all.
                        If bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).PageCount <> Nothing Then

                            Dim table_Folder_Visit_Item_Container As New Web.UI.WebControls.Table
                            With table_Folder_Visit_Item_Container
                                .CellSpacing = 0
                                .CellPadding = 0
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                .Attributes.Add("border", "0")
                            End With
                            folder_Visit_Control.Controls.Add(table_Folder_Visit_Item_Container)

                            'Table and Table Row
                            ' LandingURL row and IP row
                            Dim tRow_Landing_Page As New Web.UI.WebControls.TableRow
                            table_Folder_Visit_Item_Container.Controls.Add(tRow_Landing_Page)
                            'Table and Cell - Landing Page URL
                            Dim tCell_Landing_Page As New Web.UI.WebControls.TableCell
                            With tCell_Landing_Page
                                ' The landing link spans two columns and the count cell takes the
                                ' third, giving the three columns that the raw-data row below
                                ' spans.
                                .ColumnSpan = 2
                                .Style.Add(HtmlTextWriterStyle.Width, "90%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                            End With
                            tRow_Landing_Page.Controls.Add(tCell_Landing_Page)
                            Dim hyPerLink_Landing_Page_1 As New Web.UI.WebControls.HyperLink
                            With hyPerLink_Landing_Page_1
                                .CssClass = Me.CssStyle_PageLinks
                                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                                .NavigateUrl = bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).LandingPage
                                ' Only the display text is encoded; NavigateUrl keeps the landing
                                ' page as stored.
                                .Text = System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).LandingPage)
                                ' Opens the visited page in a new window so the report page stays
                                ' loaded.
                                .Target = "_blank"
                            End With
                            tCell_Landing_Page.Controls.Add(hyPerLink_Landing_Page_1)

                            Dim tCell_Page_Visit_Count As New Web.UI.WebControls.TableCell
                            With tCell_Page_Visit_Count
                                .CssClass = Me.CssStyle_Text
                                .Style.Add(HtmlTextWriterStyle.Width, "10%")
                                .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                                ' The format "#,###" prints 1234 as "1,234" but prints zero as an
                                ' empty string, so any count not above zero is written as the
                                ' literal "0". Zero counts are filtered out earlier, so only a
                                ' negative count reaches the Else.
                                If bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).PageCount > 0 Then
                                    .Text = String.Format("{0:#,###}", bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).PageCount)

                                Else
                                    .Text = "0"
                                End If

                            End With
                            tRow_Landing_Page.Controls.Add(tCell_Page_Visit_Count)
                            ''--------------------------------------------------------------------------------------
                            'Table and Table Row - Date, Time, Source, Bot name and Version, and Number of hits in a raw, pure all data recorded on the Landing Page
                            Dim tRow_Landing_RawData As New Web.UI.WebControls.TableRow
                            table_Folder_Visit_Item_Container.Controls.Add(tRow_Landing_RawData)
                            Dim tCell_Landing_RawData As New Web.UI.WebControls.TableCell
                            With tCell_Landing_RawData
                                .CssClass = Me.CssStyle_Text
                                ' Spans the two-column link cell plus the count cell in the row
                                ' above.
                                .ColumnSpan = 3
                                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                                .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.Padding, "8px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                                ' Cell Text is emitted as raw markup, so each record field is
                                ' HTML-encoded before it is spliced between the span tags. Only
                                ' the tags themselves and Text_FontColor go in unencoded. The cell
                                ' reads as the name, then date: time, (IP) and frequency in
                                ' brackets, with the raw data on a second line.
                                .Text = "<span style=""color: DarkOrange;"">" & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_NameVersion) & "</span> [<span style=""color: " & Me.Text_FontColor & ";"" >" & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).VisitDate) & ": " & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).VisitTime) & "</span>, (" & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).SourceIPAddress) & "), <span style=""color: DarkOrange;"">" & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_Frequency) & " </span>]<br /> <span style=""color: white;"">" & System.Web.HttpUtility.HtmlEncode(bot_Control(bot_Next_Ctr).Bot_VisitData(crawleir_Visit_Ctr).RawData) & "</span>"
                            End With
                            tRow_Landing_RawData.Controls.Add(tCell_Landing_RawData)

                        End If

                    Next
                End If
            Next

            obj_Bots = Nothing
        End Sub

        'Crawler - SBN - Reports - Bing
        Private Sub module_HKB_Report_Bing_ByName()
            Dim objCS As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim tp_Type As Type = Me.GetType
            Dim querystring_HostName As String

            querystring_HostName = System.Web.HttpContext.Current.Request.Url.Host.ToLower ' Requesting server name
            Dim dt_CurrentDate As DateTime = DateTime.Now.ToString("yyyy-MM-dd")

            'Row One - Header information
            Me.panel_CrawlerReport_Bing_ByName = New Web.UI.WebControls.Panel
            With panel_CrawlerReport_Bing_ByName
                ' Height is fixed at 800px with a vertical scrollbar, so a long Bing report
                ' scrolls inside this panel instead of stretching the page.
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = WebControls.ScrollBars.Vertical
                .Visible = True
            End With
            ' The new panel is kept in a field and added to
            ' td_HKB_Report_Container_Data_Container. That cell must already be assigned before
            ' this runs, or the Add throws.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_Bing_ByName)

            Dim table_Folder_Container As New Web.UI.WebControls.Table
            With table_Folder_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                ' The title table takes its background from the control's Background_Color
                ' property, while the cells inside use fixed rgb colours.
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Me.Background_Color)
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            panel_CrawlerReport_Bing_ByName.Controls.Add(table_Folder_Container)

            'Table and Table Row 
            Dim tRow_Folder As New Web.UI.WebControls.TableRow
            ' This first row is a single-cell title bar holding the section label and the help
            ' icon.
            table_Folder_Container.Controls.Add(tRow_Folder)
            Dim tCell_Folder_Header_Name As New Web.UI.WebControls.TableCell
            With tCell_Folder_Header_Name
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = WebControls.VerticalAlign.Middle
            End With
            tRow_Folder.Controls.Add(tCell_Folder_Header_Name)

            Dim lbl_Folder_Header_TotalPageVisits_Text As New Web.UI.WebControls.Label
            With lbl_Folder_Header_TotalPageVisits_Text
                .CssClass = Me.CssStyle_LabelText
                .Text = "Bing Registered Crawlers - Page Statisitics by Visit"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            tCell_Folder_Header_Name.Controls.Add(lbl_Folder_Header_TotalPageVisits_Text)

            Dim imgButton_Report_Help As New Web.UI.WebControls.Image
            With imgButton_Report_Help
                ' Prefixing with Me.ID keeps the help icon's ID distinct when more than one report
                ' control is on a page.
                .ID = Me.ID & "_Crawlers_Report_Statistics_Bing_HelpIcon"
                ' Same web-resource lookup as the arrow image, against the runtime type's
                ' assembly; the name must match the embedded resource exactly.
                .ImageUrl = objCS.GetWebResourceUrl(tp_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            tCell_Folder_Header_Name.Controls.Add(imgButton_Report_Help)

            Dim tRowContainer_Folders As New Web.UI.WebControls.TableRow
            table_Folder_Container.Controls.Add(tRowContainer_Folders)
            ' This assignment creates the cell that generate_HKB_Report_Bing_ByName fills with
            ' crawler folders, so this method has to run first. A second call adds another panel
            ' and points the field at that panel's new empty cell.
            td_CR_SBN_BING_Report_Container = New Web.UI.WebControls.TableCell
            With td_CR_SBN_BING_Report_Container
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = WebControls.VerticalAlign.Top
            End With
            ' The report cell has no ColumnSpan, which matches the one-cell title row above, and
            ' its 625px width matches the folder tables added into it later.
            tRowContainer_Folders.Controls.Add(td_CR_SBN_BING_Report_Container)

        End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    End Class
End Namespace
