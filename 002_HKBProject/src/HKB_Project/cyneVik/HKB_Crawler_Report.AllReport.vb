Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Xml.Serialization


Imports System.Web.Script.Serialization

Imports cyneVik.CMS
Imports cyneVik.HKB_SplashDesigner
Imports cyneVik.HKB_Crawler

Namespace HKB_Project.cyneVik

Partial Public Class HKB_Crawler_Report
    Inherits WebControl
#Region "Module_Globular_Variables"

#End Region
#Region "Module_Enumeration"

#End Region
#Region "Module_Methods"
#Region "Module_FrontEnd_Methods"

    ''' <summary>
    ''' Builds the empty shell of the all-crawlers report: a scrolling panel inside
    ''' td_HKB_Report_Container_Data_Container that holds a titled table, whose second row carries
    ''' td_CR_SBN_ALL_Report_Container. generate_HKB_Report_ALL_ByName adds every crawler's block to
    ''' that cell, so this method has to run first; otherwise the field is still Nothing when the
    ''' generator adds to it. Each call creates a new panel and a new container cell, so calling it
    ''' twice puts two shells on the page.
    ''' </summary>
    Private Sub module_HKB_Report_ALL_ByName()

        ' cs and cstype resolve the help icon's WebResource.axd URL against the assembly of this
        ' control's runtime type.
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstype As Type = Me.GetType
        Dim host_AccountName As String = HttpContext.Current.Request.Url.Host.ToLower

        Dim Date_Today As Date = Date.Now.ToString("yyyy-MM-dd")
#Region "Head_Module"
        ' The fixed 800px height keeps a long report inside the panel instead of stretching the
        ' page.
        panel_CrawlerReport_ALL_ByName = New Panel
        With panel_CrawlerReport_ALL_ByName
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")

            ' Vertical scrollbars let content taller than 800px scroll inside the panel.
            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        ' td_HKB_Report_Container_Data_Container must already exist when this method runs, or this
        ' line throws.
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_ALL_ByName)

        Dim t_All_CrawlerStatistics_Report As Table
        t_All_CrawlerStatistics_Report = New Table()
        With t_All_CrawlerStatistics_Report
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")

        End With
        panel_CrawlerReport_ALL_ByName.Controls.Add(t_All_CrawlerStatistics_Report)

        Dim tr_All_CrawlerStatistics_Report As TableRow
        tr_All_CrawlerStatistics_Report = New TableRow
        t_All_CrawlerStatistics_Report.Controls.Add(tr_All_CrawlerStatistics_Report)

        Dim td_All_CrawlerStatistics_Report As TableCell
        td_All_CrawlerStatistics_Report = New TableCell
        With td_All_CrawlerStatistics_Report
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle

        End With
        tr_All_CrawlerStatistics_Report.Controls.Add(td_All_CrawlerStatistics_Report)

        Dim Label_CrawlerReport_Title As Label
        Label_CrawlerReport_Title = New Label
        With Label_CrawlerReport_Title
            .CssClass = CssStyle_LabelText

            .Text = "All Registered Crawlers - Page Statisitics by Visit"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
        End With
        td_All_CrawlerStatistics_Report.Controls.Add(Label_CrawlerReport_Title)

        Dim img_HelpIcon As Image
        img_HelpIcon = New Image
        With img_HelpIcon
            ' Prefixing the ID with Me.ID keeps the icon distinct for each control instance. Its
            ' suffix also keeps it apart from the Ask report's help icon.
            .ID = Me.ID & "_Crawlers_Report_Statistics_All_HelpIcon"
            ' The name must match a web resource registered for that assembly. GetWebResourceUrl
            ' returns a WebResource.axd URL that serves the image.
            .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_All_CrawlerStatistics_Report.Controls.Add(img_HelpIcon)

        Dim tr_All_CrawlerStatistics_Report_Container As TableRow
        tr_All_CrawlerStatistics_Report_Container = New TableRow
        t_All_CrawlerStatistics_Report.Controls.Add(tr_All_CrawlerStatistics_Report_Container)

        ' The cell is held in a field because generate_HKB_Report_ALL_ByName fills it later with
        ' one table per crawler.
        td_CR_SBN_ALL_Report_Container = New TableCell
        With td_CR_SBN_ALL_Report_Container
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top

        End With
        tr_All_CrawlerStatistics_Report_Container.Controls.Add(td_CR_SBN_ALL_Report_Container)

#End Region
    End Sub

    ''' <summary>
    ''' Fills td_CR_SBN_ALL_Report_Container, created by module_HKB_Report_ALL_ByName, with one
    ''' collapsible block per crawler. Each block has a header row with the crawler's name, its help
    ''' URL and an Open toggle, then a thin black separator row, then a row holding a hidden panel
    ''' that lists the crawler's visited pages. Clicking the name or the arrow calls the client-side
    ''' expand_CS_SBN_All_FolderContainer with that block's panel id, label id and index.
    ''' </summary>
    Private Sub generate_HKB_Report_ALL_ByName()

        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstype As Type = Me.GetType
        Dim host_AccountName As String = HttpContext.Current.Request.Url.Host.ToLower

        Dim Date_Today As Date = Date.Now.ToString("yyyy-MM-dd")
        Dim CRS As New HKB_Crawler_Report_Statistics_All
        Dim Max_Array As Integer = CRS.get_Report_Count
        ' A Dim with upper bound Max_Array makes Max_Array + 1 slots, and the loop below reads
        ' only indexes 0 to Max_Array - 1. The array goes to create_Crawler_Statistics_Report
        ' together with Max_Array before any rendering. A slot's Bot_VisitData may still be
        ' Nothing, which the check further down handles.
        Dim Crawlers_All_Statistics(Max_Array) As structure_CrawlerStatisitcs
        Dim CrawlerStatistic_Create_Result As Integer = CRS.create_Crawler_Statistics_Report(Crawlers_All_Statistics, Max_Array)
#Region "Head_Module"

        ' Declared once and replaced on each pass, so each block's pages go into the panel created
        ' in that same pass.
        Dim panel_All_Folder_Container As Panel = Nothing

        ' With Max_Array = 3, blocks 0, 1 and 2 are built. With 0 the loop does not run and the
        ' container stays empty.
        For Ctr As Integer = 0 To Max_Array - 1
            Dim t_All_CrawlerStatistics_Report As Table
            t_All_CrawlerStatistics_Report = New Table()
            With t_All_CrawlerStatistics_Report
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            ' Each crawler's table is appended in turn, so blocks appear in array order.
            td_CR_SBN_ALL_Report_Container.Controls.Add(t_All_CrawlerStatistics_Report)

            Dim tr_All_CrawlerStatistics_Report_Header As TableRow
            tr_All_CrawlerStatistics_Report_Header = New TableRow
            t_All_CrawlerStatistics_Report.Controls.Add(tr_All_CrawlerStatistics_Report_Header)

            Dim td_All_CrawlerStatistics_Report_Header_Left As TableCell
            td_All_CrawlerStatistics_Report_Header_Left = New TableCell
            With td_All_CrawlerStatistics_Report_Header_Left
                ' The id is written as a plain attribute, so the page carries exactly this string,
                ' and the Ctr suffix keeps header cells unique between blocks. The three header
                ' cells take 30%, 55% and 15% of the width, which adds up to 100%.
                .Attributes.Add("id", "td_CR_SBN_ALL_Folder_Header_Left_" & Ctr.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")

            End With
            tr_All_CrawlerStatistics_Report_Header.Controls.Add(td_All_CrawlerStatistics_Report_Header_Left)

            Dim Label_CrawlerReportContainer_Name As Label
            Label_CrawlerReportContainer_Name = New Label
            With Label_CrawlerReportContainer_Name
                ' The server ID combines Me.ID with the block index, so each crawler-name label is
                ' unique on the page.
                .ID = Me.ID & "_lbl_CR_SBN_FolderName_All_Field_" & Ctr.ToString
                .CssClass = CssStyle_PageLinks
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")

                ' The name is HTML-encoded because a Label writes its Text into the page as
                ' markup.
                .Text = HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_NameVersion)
                ' The first two arguments are the ids given to this block's folder panel and
                ' slider label further down. The Ctr suffix must match in all three places, or the
                ' toggle reaches another block's elements.
                .Attributes.Add("onclick", "expand_CS_SBN_All_FolderContainer('_panel_CR_SBN_All_Folder_Container_" & Ctr.ToString & "', '_lbl_CR_SBN_All_Slider_Field_" & Ctr.ToString & "', " & Ctr.ToString & ");")
                .ToolTip = "Click to show or hide these records"

            End With
            td_All_CrawlerStatistics_Report_Header_Left.Controls.Add(Label_CrawlerReportContainer_Name)

            Dim td_All_CrawlerStatistics_Report_Header_Center As TableCell
            td_All_CrawlerStatistics_Report_Header_Center = New TableCell
            With td_All_CrawlerStatistics_Report_Header_Center
                .Attributes.Add("id", "td_CR_SBN_ALL_Folder_Header_Center_" & Ctr.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "55%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")

            End With
            tr_All_CrawlerStatistics_Report_Header.Controls.Add(td_All_CrawlerStatistics_Report_Header_Center)

            Dim hyp_HelpLink As HyperLink
            hyp_HelpLink = New HyperLink
            With hyp_HelpLink
                .CssClass = CssStyle_PageLinks
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                ' The help URL serves as both the target and the visible text of the link.
                .NavigateUrl = Crawlers_All_Statistics(Ctr).Bot_HelpUrl
                .Text = Crawlers_All_Statistics(Ctr).Bot_HelpUrl
                .ToolTip = "Click to learn more about this crawler"

            End With
            td_All_CrawlerStatistics_Report_Header_Center.Controls.Add(hyp_HelpLink)

            Dim td_All_CrawlerStatistics_Report_Header_Right As TableCell
            td_All_CrawlerStatistics_Report_Header_Right = New TableCell
            With td_All_CrawlerStatistics_Report_Header_Right
                .Attributes.Add("id", "td_CR_SBN_ALL_Folder_Header_Right_" & Ctr.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "15%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")

            End With
            tr_All_CrawlerStatistics_Report_Header.Controls.Add(td_All_CrawlerStatistics_Report_Header_Right)

            Dim label_Slider As Label
            label_Slider = New Label
            With label_Slider
                ' Set as a plain id attribute so the onclick calls can find this label by its
                ' exact string. The label starts as Open to match the folder panel, which starts
                ' hidden.
                .Attributes.Add("id", "_lbl_CR_SBN_All_Slider_Field_" & Ctr.ToString)
                .CssClass = "_expandText"
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                .Text = "Open"
            End With
            td_All_CrawlerStatistics_Report_Header_Right.Controls.Add(label_Slider)

            Dim Img_Slider_CR_SBN_FolderContainer As Image
            Img_Slider_CR_SBN_FolderContainer = New Image
            With Img_Slider_CR_SBN_FolderContainer
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                ' The arrow carries the same onclick as the name label, so either one toggles the
                ' block.
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.slide_Down.png")
                .Attributes.Add("onclick", "expand_CS_SBN_All_FolderContainer('_panel_CR_SBN_All_Folder_Container_" & Ctr.ToString & "', '_lbl_CR_SBN_All_Slider_Field_" & Ctr.ToString & "', " & Ctr.ToString & ");")
                .ToolTip = "Click to show or hide these records"


            End With
            td_All_CrawlerStatistics_Report_Header_Right.Controls.Add(Img_Slider_CR_SBN_FolderContainer)

            Dim tr_CR_SBN_STYLE_1_RowFlag As TableRow
            tr_CR_SBN_STYLE_1_RowFlag = New TableRow
            t_All_CrawlerStatistics_Report.Controls.Add(tr_CR_SBN_STYLE_1_RowFlag)

            Dim td_CR_SBN_STYLE_1_RowFlag As TableCell
            td_CR_SBN_STYLE_1_RowFlag = New TableCell
            With td_CR_SBN_STYLE_1_RowFlag
                ' Spans the three header cells to draw a 5px black line between the header and the
                ' block's contents.
                .ColumnSpan = 3
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")


            End With
            tr_CR_SBN_STYLE_1_RowFlag.Controls.Add(td_CR_SBN_STYLE_1_RowFlag)

            Dim tr_CR_SBN_STYLE_1_RowContent As TableRow
            tr_CR_SBN_STYLE_1_RowContent = New TableRow
            t_All_CrawlerStatistics_Report.Controls.Add(tr_CR_SBN_STYLE_1_RowContent)

            Dim td_CR_SBN_STYLE_1_Report_Container As TableCell
            td_CR_SBN_STYLE_1_Report_Container = New TableCell
            With td_CR_SBN_STYLE_1_Report_Container
                ' Spans the three header columns so the folder panel gets the full 625px width.
                .ColumnSpan = 3
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top

            End With
            tr_CR_SBN_STYLE_1_RowContent.Controls.Add(td_CR_SBN_STYLE_1_Report_Container)

            panel_All_Folder_Container = New Panel
            With panel_All_Folder_Container
                ' This id must equal the first argument of the onclick calls built for this block.
                ' display:none keeps the page list hidden until the toggle shows it.
                .Attributes.Add("id", "_panel_CR_SBN_All_Folder_Container_" & Ctr.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")


            End With
            td_CR_SBN_STYLE_1_Report_Container.Controls.Add(panel_All_Folder_Container)

            ' A crawler with no visit data still gets its header row and an empty folder.
            If Not Crawlers_All_Statistics(Ctr).Bot_VisitData Is Nothing Then
                For dataCtr As Integer = 0 To Crawlers_All_Statistics(Ctr).Bot_VisitData.Length - 1
                    ' A page whose PageCount is 0 gets no table, so a crawler whose entries are
                    ' all zero shows an empty folder.
                    If Not Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).PageCount = 0 Then
                        Dim t_All_CrawlerStatistics_Report_Content As Table
                        t_All_CrawlerStatistics_Report_Content = New Table()
                        With t_All_CrawlerStatistics_Report_Content
                            .CellSpacing = 0
                            .CellPadding = 0

                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Attributes.Add("border", "0")

                        End With
                        ' Each visited page gets its own small table inside the folder panel: one
                        ' row with the page link and its count, then one row with the visit
                        ' details.
                        panel_All_Folder_Container.Controls.Add(t_All_CrawlerStatistics_Report_Content)

                        Dim tr_All_CrawlerStatistics_Report_Content_PageHeader As TableRow
                        tr_All_CrawlerStatistics_Report_Content_PageHeader = New TableRow
                        t_All_CrawlerStatistics_Report_Content.Controls.Add(tr_All_CrawlerStatistics_Report_Content_PageHeader)

                        Dim td_All_CrawlerStatistics_Report_Content_PageHeader As TableCell
                        td_All_CrawlerStatistics_Report_Content_PageHeader = New TableCell
                        With td_All_CrawlerStatistics_Report_Content_PageHeader
                            ' Two spanned columns plus the count cell give three columns, which
                            ' matches the ColumnSpan of 3 on the details cell below.
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")
                            .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "10px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                        End With
                        tr_All_CrawlerStatistics_Report_Content_PageHeader.Controls.Add(td_All_CrawlerStatistics_Report_Content_PageHeader)


                        Dim hyp_PageItem As HyperLink
                        hyp_PageItem = New HyperLink
                        With hyp_PageItem
                            .CssClass = CssStyle_PageLinks

                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

                            ' NavigateUrl takes the landing page as recorded, while the visible
                            ' text is HTML-encoded. Target _blank opens the page in a new browser
                            ' window.
                            .NavigateUrl = Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).LandingPage
                            .Text = HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).LandingPage)
                            .Target = "_blank"


                        End With
                        td_All_CrawlerStatistics_Report_Content_PageHeader.Controls.Add(hyp_PageItem)

                        Dim td_All_CrawlerStatistics_Report_Content_PageCount As TableCell
                        td_All_CrawlerStatistics_Report_Content_PageCount = New TableCell
                        With td_All_CrawlerStatistics_Report_Content_PageCount
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")
                            .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

                        End With
                        tr_All_CrawlerStatistics_Report_Content_PageHeader.Controls.Add(td_All_CrawlerStatistics_Report_Content_PageCount)

                        Dim label_All_Crawler_PageCount As Label
                        label_All_Crawler_PageCount = New Label
                        With label_All_Crawler_PageCount
                            .CssClass = CssStyle_Text
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.85em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                            ' The #,### format prints 1234 as 1,234 but prints nothing for 0,
                            ' because every digit is optional. The Else branch therefore writes 0
                            ' for any value that is not positive.
                            If Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).PageCount > 0 Then
                                .Text = String.Format("{0:#,###}", Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).PageCount)
                            Else
                                .Text = "0"
                            End If

                        End With
                        td_All_CrawlerStatistics_Report_Content_PageCount.Controls.Add(label_All_Crawler_PageCount)

                        Dim tr_All_CrawlerStatistics_Report_Content_RowContent As TableRow
                        tr_All_CrawlerStatistics_Report_Content_RowContent = New TableRow
                        t_All_CrawlerStatistics_Report_Content.Controls.Add(tr_All_CrawlerStatistics_Report_Content_RowContent)

                        Dim td_All_CrawlerStatistics_Report_Content_Details As TableCell
                        td_All_CrawlerStatistics_Report_Content_Details = New TableCell
                        With td_All_CrawlerStatistics_Report_Content_Details
                            .CssClass = CssStyle_Text
                            .ColumnSpan = 3
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.Padding, "8px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            ' A TableCell renders its Text as raw markup, so the HTML is built by
                            ' hand and each record value passes through HtmlEncode before it goes
                            ' in; Text_FontColor goes into the style as it is. The line shows the
                            ' crawler name in orange, then in brackets the date: time, the source
                            ' IP in parentheses and the frequency in orange, with the raw record
                            ' text in white on a second line.
                            .Text = "<span style=""color: DarkOrange;"">" & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_NameVersion) & "</span> [<span style=""color: " & Text_FontColor & ";"" >" & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).VisitDate) & ": " & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).VisitTime) & "</span>, (" & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).SourceIPAddress) & "), <span style=""color: DarkOrange;"">" & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_Frequency) & " </span>]<br /> <span style=""color: white;"">" & HttpUtility.HtmlEncode(Crawlers_All_Statistics(Ctr).Bot_VisitData(dataCtr).RawData) & "</span>"

                        End With
                        tr_All_CrawlerStatistics_Report_Content_RowContent.Controls.Add(td_All_CrawlerStatistics_Report_Content_Details)
                    End If
                Next
            End If
        Next

        CRS = Nothing

#End Region
    End Sub
    ''' <summary>
    ''' Builds the same shell as module_HKB_Report_ALL_ByName for the Ask crawler report and leaves
    ''' td_CR_SBN_ASK_Report_Container empty for its rows. Only the panel field, the title, the help
    ''' icon's ID and the container field differ.
    ''' </summary>
    Private Sub module_HKB_Report_Ask_ByName()

        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstype As Type = Me.GetType
        Dim host_AccountName As String = HttpContext.Current.Request.Url.Host.ToLower

        Dim Date_Today As Date = Date.Now.ToString("yyyy-MM-dd")
#Region "Head_Module"
        ' A new panel, separate from the all-crawlers panel. Both are added to
        ' td_HKB_Report_Container_Data_Container in the order the methods are called.
        panel_CrawlerReport_Ask_ByName = New Panel
        With panel_CrawlerReport_Ask_ByName
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")

            .ScrollBars = ScrollBars.Vertical
            .Visible = True
        End With
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_CrawlerReport_Ask_ByName)

        Dim t_Ask_CrawlerStatistics_Report As Table
        t_Ask_CrawlerStatistics_Report = New Table()
        With t_Ask_CrawlerStatistics_Report
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")

        End With
        panel_CrawlerReport_Ask_ByName.Controls.Add(t_Ask_CrawlerStatistics_Report)

        Dim tr_Ask_CrawlerStatistics_Report As TableRow
        tr_Ask_CrawlerStatistics_Report = New TableRow
        t_Ask_CrawlerStatistics_Report.Controls.Add(tr_Ask_CrawlerStatistics_Report)

        Dim td_Ask_CrawlerStatistics_Report As TableCell
        td_Ask_CrawlerStatistics_Report = New TableCell
        With td_Ask_CrawlerStatistics_Report
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle

        End With
        tr_Ask_CrawlerStatistics_Report.Controls.Add(td_Ask_CrawlerStatistics_Report)

        Dim Label_CrawlerReport_Title As Label
        Label_CrawlerReport_Title = New Label
        With Label_CrawlerReport_Title
            .CssClass = CssStyle_LabelText

            .Text = "Ask Registered Crawlers - Page Statisitics by Visit"
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
        End With
        td_Ask_CrawlerStatistics_Report.Controls.Add(Label_CrawlerReport_Title)

        Dim img_HelpIcon As Image
        img_HelpIcon = New Image
        With img_HelpIcon
            ' The _Ask_ suffix keeps this icon's ID apart from the all-crawlers icon when both
            ' shells are built in one control.
            .ID = Me.ID & "_Crawlers_Report_Statistics_Ask_HelpIcon"
            .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        td_Ask_CrawlerStatistics_Report.Controls.Add(img_HelpIcon)

        Dim tr_Ask_CrawlerStatistics_Report_Container As TableRow
        tr_Ask_CrawlerStatistics_Report_Container = New TableRow
        t_Ask_CrawlerStatistics_Report.Controls.Add(tr_Ask_CrawlerStatistics_Report_Container)

        ' Held in a field so rows can be added after this method has built the shell; the field is
        ' Nothing until this method runs.
        td_CR_SBN_ASK_Report_Container = New TableCell
        With td_CR_SBN_ASK_Report_Container
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top

        End With
        tr_Ask_CrawlerStatistics_Report_Container.Controls.Add(td_CR_SBN_ASK_Report_Container)

#End Region
    End Sub


#End Region


#End Region
End Class
End Namespace
