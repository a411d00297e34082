' Renders and drives a landing-statistics report control built on WebControl. On the first request
' OnLoad checks the session sign-in flag, shows the total-landings graph and the
' direct-page-landings report, fills the headline labels and picks a performance rank image. Each
' graph button postback shows one of five graph panels and asks HKB_Landings_Charts_Class for that
' graph's image URL. Each report button postback shows one of six report panels, runs its
' generator and returns the graph area to the total-landings panel. Two builder methods assemble
' control trees, and appearance settings live in view state-backed properties.
#Region "Imports"
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
#End Region

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Landing_Report
        Inherits WebControl

#Region "Private Report Code"
#Region "Containers"
        ''' <summary>
        ''' Holds the 21-day organic landing chart container. It stays Nothing until
        ''' module_HKB_Graph_LandingCount_30Day assigns it, so that method must run before OnLoad or
        ''' any button handler sets its Visible property.
        ''' </summary>
        Private panel_Graph_LandingCounts_30Day As Panel
#End Region

        ''' <summary>
        ''' Chart image inside panel_Graph_LandingCounts_30Day. Its URL starts as a static
        ''' placeholder and is replaced by ib_SE_Graph_PageLandings_21Day_Click, which also needs
        ''' the builder to have run first.
        ''' </summary>
        Private img_LandingCount_Graph_30Day As Image

        ''' <summary>
        ''' Builds a 500 by 400 pixel help box as a two-row table: a banner row with an embedded
        ''' image background and a content row holding an empty panel. The box is added to this
        ''' control hidden, so it takes no space until something changes its display style.
        ''' </summary>
        Private Sub module_HKB_Modal_Help()
            ' The client script manager and this control's runtime type are passed together to
            ' GetWebResourceUrl. The type selects the assembly whose embedded resources are looked
            ' up.
            Dim page_scripts As ClientScriptManager = Page.ClientScript
            Dim tp As Type = Me.GetType()

            Dim panel_HKB_Landing_Help_MainContainer As New Panel()
            With panel_HKB_Landing_Help_MainContainer
                ' Prefixing with the control's own ID keeps the generated ID distinct when more
                ' than one instance of the control sits on a page.
                .ID = ID & "_panel_HKB_Landing_Help_Container"
                .Style.Add(HtmlTextWriterStyle.Width, "500px")
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
                ' A CSS display of none hides the box in the browser while it is still rendered.
                ' This differs from Visible = False, which would leave it out of the markup
                ' entirely.
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add("border", "solid 2px rgb(80,80,80)")
            End With
            Controls.Add(panel_HKB_Landing_Help_MainContainer)

            Dim table_Generated As New Table()
            With table_Generated
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            panel_HKB_Landing_Help_MainContainer.Controls.Add(table_Generated)
            Dim tr_banner As New TableRow()
            table_Generated.Controls.Add(tr_banner)

            Dim td_Banner As New TableCell()
            With td_Banner
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                ' The 46 pixel banner plus the 354 pixel content row add up to the 400 pixel
                ' height set on the outer panel.
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, page_scripts.GetWebResourceUrl(tp, "HKB_Project.HKB_Landing_Help_Banner.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            tr_banner.Controls.Add(td_Banner)

            Dim tr_main As New TableRow()
            table_Generated.Controls.Add(tr_main)

            Dim td_Main As New TableCell()
            With td_Main
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
                .VerticalAlign = VerticalAlign.Top
            End With
            tr_main.Controls.Add(td_Main)

            Dim panel_Module_Help As New Panel()
            With panel_Module_Help
                ' The content panel is left empty here. Its ID, derived from the control ID, is
                ' what identifies it in the rendered page.
                .ID = ID & "_panel_HKB_Landing_Help_Content"
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
            End With
            td_Main.Controls.Add(panel_Module_Help)
        End Sub 'Module_HKB_Modal_Help

#Region "generate the display"
        ''' <summary>
        ''' Runs the base load first, then stops unsigned sessions. For a signed-in session on its
        ''' first request, it sets the default panels, builds the direct landings report and the
        ''' total-landings graph, and fills the landing count, domain, performance index and start
        ''' date labels.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)

            ' Only signed in users may view the report, on postbacks as well
            If HttpContext.Current.Session("HKB_Login") Is Nothing OrElse HttpContext.Current.Session("HKB_Login") = False Then
                ' The single-argument Redirect ends the response, so nothing below it runs for a
                ' session without a true HKB_Login value.
                HttpContext.Current.Response.Redirect("HKB_Login.aspx")
            End If

            ' The setup below happens only on the first request. On postbacks the button handlers
            ' choose the panels, and view state carries the label and image values forward.
            If Page.IsPostBack = False Then
                Dim page_scripts As ClientScriptManager = Page.ClientScript
                Dim tp As Type = Me.GetType()
                Dim q1 As String = Nothing
                ' The login check at the top of OnLoad has passed, so the session is signed in.
                q1 = HttpContext.Current.Session("HKB_Q1")

                Dim _HKB_Settings As New HKB_Landings_Class()
                Dim confirm_Forlders_Files As Boolean = False
                confirm_Forlders_Files = _HKB_Settings.CheckForFilesAndFolders()
                _HKB_Settings = Nothing

                ' The starting state matches what ib_SE_Graph_PageLandings_Click sets: the total
                ' graph shows and the other four graph panels are hidden.
                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                ' This field is assigned by module_HKB_Graph_LandingCount_30Day. If that method
                ' has not run yet, this line throws a null reference.
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False

                ' Of the six report panels, only the direct page landings panel starts visible,
                ' which matches ib_SE_Report_Direct_PageLandings_Click.
                panel_Report_DirectPageLandings.Visible = True
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = False


                generate_HKB_Report_DirectPageLandings()

                Dim TotalLanding_Graph As New HKB_Landings_Charts_Class()
                ' The charts class is given this control's ID and returns the URL of the bar graph
                ' it produced. That URL becomes the image source.
                img_LandingCount_Graph_BarGraph_II.ImageUrl = TotalLanding_Graph.draw_LandingPage_BarGraphs_MultiSeries(ID)
                TotalLanding_Graph = Nothing

                Dim tl As New HKB_Landings_Class
                Dim landing_Count As Integer = tl.get_TotalLanding_Count
                ' The group separator comes from the current culture; under en-US, 1234567 shows
                ' as "1,234,567", and zero as "0".
                lbl_HKB_Landing_PageLandings.Text = String.Format("{0:#,##0}", landing_Count)
                Dim start_date As Date = tl.get_StartDate
                Dim ts As New TimeSpan
                Dim now_date As Date = Date.Now
                ' The span runs from the start date reported by HKB_Landings_Class to the current
                ' server time. Its Days property counts whole days only, so a start earlier today
                ' gives 0.
                ts = now_date.Subtract(start_date)
                Dim alexa_index As Integer = ts.Days
                Dim days_online As Integer = 0
                Dim performance_index As Integer = 0
                Try
                    ' The VB / operator divides as Double, so the result is the average landings
                    ' per day scaled to 30 days. For example, 3000 landings over 100 days gives 30
                    ' times 30 = 900, and 10 landings over 7 days gives about 42.86, which rounds
                    ' to 43. With zero days the division yields Infinity or NaN, the conversion to
                    ' Integer throws, and the Catch sets the index to 0.
                    performance_index = (landing_Count / alexa_index) * 30
                Catch ex As Exception
                    performance_index = 0
                End Try
                ' Cases are tested top to bottom, so the first upper bound the index is below
                ' wins. For example, 900 falls through the bounds 50, 100, 200, 400 and 600 and
                ' lands in the 1200 bound, giving Rank 6. A negative index, from a start date in
                ' the future, gives Rank 1. An index of 18800 or more matches no case and leaves
                ' the image and tooltip as they were.
                Select Case performance_index
                    Case Is < 50
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_1.png")
                        img_Performance.ToolTip = "Rank 1 of 10"
                    Case Is < 100
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_2.png")
                        img_Performance.ToolTip = "Rank 2 of 10"
                    Case Is < 200
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_3.png")
                        img_Performance.ToolTip = "Rank 3 of 10"
                    Case Is < 400
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_4.png")
                        img_Performance.ToolTip = "Rank 4 of 10"
                    Case Is < 600
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_5.png")
                        img_Performance.ToolTip = "Rank 5 of 10"
                    Case Is < 1200
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_6.png")
                        img_Performance.ToolTip = "Rank 6 of 10"
                    Case Is < 2400
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_7.png")
                        img_Performance.ToolTip = "Rank 7 of 10"
                    Case Is < 4800
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_8.png")
                        img_Performance.ToolTip = "Rank 8 of 10"
                    Case Is < 9600
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_9.png")
                        img_Performance.ToolTip = "Rank 9 of 10"
                    Case Is < 18800
                        img_Performance.ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.Index_10.png")
                        img_Performance.ToolTip = "Rank 10 of 10"
                End Select
                tl = Nothing
                ' Url.Host carries no scheme or port. It is upper-cased only for display.
                Dim domain_Name As String = HttpContext.Current.Request.Url.Host.ToUpper()
                lbl_HKB_Landing_DomainName.Text = domain_Name
                lbl_Statisitcs_Field.Text = performance_index.ToString()
                ' MMM takes the month abbreviation from the current culture, so the label text
                ' depends on the server's culture settings.
                lbl_FileDate_Field.Text = start_date.ToString("MMM dd, yyyy")
            End If
        End Sub

#End Region

#Region "Graph Buttons"
        ''' <summary>
        ''' Each graph button handler follows the same pattern. It shows exactly one of the five
        ''' graph panels, asks a new HKB_Landings_Charts_Class for that graph's image URL by passing
        ''' the control ID, and then blocks the request thread for one second. This one restores the
        ''' total-landings bar graph.
        ''' </summary>
        Protected Sub ib_SE_Graph_PageLandings_Click(sender As Object, e As ImageClickEventArgs)
            ' The handlers act only on postbacks, which is the only time a button click event is
            ' raised.
            If Page.IsPostBack Then
                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False

                Dim TotalLanding_Graph As New HKB_Landings_Charts_Class()
                img_LandingCount_Graph_BarGraph_II.ImageUrl = TotalLanding_Graph.draw_LandingPage_BarGraphs_MultiSeries(ID)
                TotalLanding_Graph = Nothing
                ' Thread.Sleep holds the request for a full second before the rest of the page
                ' lifecycle continues. This adds a second to every graph button response.
                System.Threading.Thread.Sleep(1000)
            End If
        End Sub

        ''' <summary>
        ''' Shows the time-landed graph panel and draws its multi-series chart into
        ''' img_LandingCount_LandingTime_Graph.
        ''' </summary>
        Protected Sub ib_SE_Graph_TimeLanded_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Graph_LandingCounts_Total.Visible = False
                panel_Graph_LandingCounts_TimeLanded.Visible = True
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False

                Dim TimeLanded_Graph As New HKB_Landings_Charts_Class()
                img_LandingCount_LandingTime_Graph.ImageUrl = TimeLanded_Graph.draw_LandingPage_TimeLanded_MultiSeries(ID)
                TimeLanded_Graph = Nothing
                System.Threading.Thread.Sleep(1000)
            End If
        End Sub

        ''' <summary>
        ''' Shows the pay-per-click panel and fills img_PayPerClick_LandingTime_Graph with the
        ''' 21-day pay-per-click count chart.
        ''' </summary>
        Protected Sub ib_SE_Graph_PayPerClick_21Days_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Graph_LandingCounts_Total.Visible = False
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = True

                Dim PayPerClick_21Days As New HKB_Landings_Charts_Class()
                img_PayPerClick_LandingTime_Graph.ImageUrl = PayPerClick_21Days.draw_PayPerClick_Marketing_Count_21Days(ID)
                PayPerClick_21Days = Nothing
                System.Threading.Thread.Sleep(1000)
            End If
        End Sub

        ''' <summary>
        ''' Shows the back-links panel and fills img_BackLinks_LandingTime_Graph with the 21-day
        ''' back-link website count chart.
        ''' </summary>
        Protected Sub ib_SE_Graph_BackLink_21Days_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Graph_LandingCounts_Total.Visible = False
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = True
                panel_Graph_PayPerClick_TimeLanded.Visible = False

                Dim Backlinks_21Day As New HKB_Landings_Charts_Class()
                img_BackLinks_LandingTime_Graph.ImageUrl = Backlinks_21Day.draw_Backlinks_Website_Count_21Days(ID)
                Backlinks_21Day = Nothing
                System.Threading.Thread.Sleep(1000)
            End If
        End Sub

        ''' <summary>
        ''' Shows the panel built by module_HKB_Graph_LandingCount_30Day and points its image at the
        ''' 21-day organic keyword landing chart. Both fields must already be assigned by that
        ''' builder.
        ''' </summary>
        Protected Sub ib_SE_Graph_PageLandings_21Day_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Graph_LandingCounts_Total.Visible = False
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = True
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
                Dim LandingCount_30Days As New HKB_Landings_Charts_Class()
                img_LandingCount_Graph_30Day.ImageUrl = LandingCount_30Days.draw_Organic_Keyword_Landing_Count_21Days(ID)
                LandingCount_30Days = Nothing
                System.Threading.Thread.Sleep(1000)

            End If
        End Sub

#End Region

#Region "Report Buttons"
        ''' <summary>
        ''' Each report button handler shows exactly one of the six report panels, runs the
        ''' generator for that report, and switches the graph area back to the total-landings panel.
        ''' This one regenerates the direct page landings report.
        ''' </summary>
        Protected Sub ib_SE_Report_Direct_PageLandings_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = True
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = False
                generate_HKB_Report_DirectPageLandings()

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
            End If
        End Sub
        ''' <summary>
        ''' Shows the bounce rate panel and fills it through generate_HKB_Report_PageBounce.
        ''' </summary>
        Protected Sub ib_SE_Report_BounceRate_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = False
                panel_Report_BounceRates.Visible = True
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = False
                generate_HKB_Report_PageBounce()

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
            End If
        End Sub
        ''' <summary>
        ''' Shows the click-through panel and fills it through
        ''' generate_HKB_Report_SiteClickThroughs.
        ''' </summary>
        Protected Sub ib_SE_Report_ClickThrough_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = False
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = True
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = False
                generate_HKB_Report_SiteClickThroughs()

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
            End If
        End Sub
        ''' <summary>
        ''' Shows the 7-day landing journal panel and fills it through
        ''' generate_HKB_Report_LandingJournel_7Day.
        ''' </summary>
        Protected Sub ib_SE_Report_LandingJournel_7Day_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = False
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = True
                generate_HKB_Report_LandingJournel_7Day()

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
            End If
        End Sub
        ''' <summary>
        ''' Shows the pay-per-click journal panel. Its generator runs after the graph panels are
        ''' reset rather than before, and no step depends on that order.
        ''' </summary>
        Protected Sub ib_SE_Report_PayPerClicks_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = False
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = False
                panel_Report_LandingJournel_PayPerClicks.Visible = True
                panel_Report_LandingJournel_7Day.Visible = False

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
                generate_HKB_Report_PayPerClick_7Day()
            End If
        End Sub
        ''' <summary>
        ''' Shows the back-links journal panel and fills it through
        ''' generate_HKB_Report_Backlinks_7Days.
        ''' </summary>
        Protected Sub ib_SE_Report_Backlinks_Click(sender As Object, e As ImageClickEventArgs)
            If Page.IsPostBack Then
                panel_Report_DirectPageLandings.Visible = False
                panel_Report_BounceRates.Visible = False
                panel_Report_ClickThroughs.Visible = False
                panel_Report_LandingJournel_BackLinks.Visible = True
                panel_Report_LandingJournel_PayPerClicks.Visible = False
                panel_Report_LandingJournel_7Day.Visible = False
                generate_HKB_Report_Backlinks_7Days()

                panel_Graph_LandingCounts_Total.Visible = True
                panel_Graph_LandingCounts_TimeLanded.Visible = False
                panel_Graph_LandingCounts_30Day.Visible = False
                panel_Graph_BackLinks_TimeLanded.Visible = False
                panel_Graph_PayPerClick_TimeLanded.Visible = False
            End If
        End Sub

#End Region

#Region "generate_module_Graph_LandingCountChart_30_Days "
        ''' <summary>
        ''' Builds the 21-day organic landing chart container inside
        ''' td_HKB_Graph_Container_Image_Container. The container is a 650 pixel table with a header
        ''' row holding a title and a help icon, a spacer row, the chart image row and a closing
        ''' spacer row. Both the panel and the image are kept in fields so the graph button handlers
        ''' can toggle and refill them later.
        ''' </summary>
        Private Sub module_HKB_Graph_LandingCount_30Day()
            Dim page_scripts As ClientScriptManager = Page.ClientScript
            Dim tp As Type = Me.GetType()

            ' A new Panel replaces whatever the field held, so calling this method twice adds a
            ' second container and the field tracks only the newer one.
            panel_Graph_LandingCounts_30Day = New Panel

            Dim lbl_TotalImpressionCount_Header As Label
            Dim ib_TotalImpressionCount_HelpIcon As Image

            With panel_Graph_LandingCounts_30Day
                .ID = ID & "_panel_Graph_LandingCounts_30Day"
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .Visible = True
            End With
            td_HKB_Graph_Container_Image_Container.Controls.Add(panel_Graph_LandingCounts_30Day)

            Dim table_Main As New Table()
            With table_Main
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                ' Background_Color, CssStyle_LabelText and Text_FontColor are read once, at build
                ' time. Changing those properties after this method runs does not restyle the
                ' controls built here.
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            End With
            panel_Graph_LandingCounts_30Day.Controls.Add(table_Main)


            Dim tr_header As New TableRow()
            table_Main.Controls.Add(tr_header)

            Dim td_CPC_ChartLabel_Container As New TableCell()
            With td_CPC_ChartLabel_Container
                ' Spanning two columns keeps the header and spacer cells across the full table
                ' width, while the data row holds a single cell.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr_header.Controls.Add(td_CPC_ChartLabel_Container)


            lbl_TotalImpressionCount_Header = New Label()
            With lbl_TotalImpressionCount_Header
                .CssClass = CssStyle_LabelText
                ' The text is rendered as is, so the trailing &nbsp; separates the title from the
                ' help icon that follows.
                .Text = "21 Day Organic Landing Chart&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            End With
            td_CPC_ChartLabel_Container.Controls.Add(lbl_TotalImpressionCount_Header)

            ib_TotalImpressionCount_HelpIcon = New Image()
            With ib_TotalImpressionCount_HelpIcon
                ' This ID is built from the control's ID, the same way as the other generated IDs.
                .ID = ID & "_Landing_LandingChart_30Day_Graph_HelpIcon"
                .ImageUrl = page_scripts.GetWebResourceUrl(tp, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            td_CPC_ChartLabel_Container.Controls.Add(ib_TotalImpressionCount_HelpIcon)


            Dim tr_Spacer_2 As New TableRow()
            table_Main.Controls.Add(tr_Spacer_2)

            Dim td_Spacer_2 As New TableCell()
            With td_Spacer_2
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                ' Width is the WebControl Width unit. When it was never set, its string form is
                ' empty and the spacer gets an empty width value.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            End With
            tr_Spacer_2.Controls.Add(td_Spacer_2)

#Region "Data Row"

            Dim tr_Data As New TableRow()
            table_Main.Controls.Add(tr_Data)

            Dim td_Data As New TableCell()
            With td_Data
                .Style.Add(HtmlTextWriterStyle.Width, "640px")
                .Style.Add(HtmlTextWriterStyle.Height, "440px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            End With
            tr_Data.Controls.Add(td_Data)

            img_LandingCount_Graph_30Day = New Image()
            With img_LandingCount_Graph_30Day
                .ImageAlign = ImageAlign.Middle
                ' This is a static placeholder chart that shows until the 21-day graph button
                ' replaces the URL with one from HKB_Landings_Charts_Class.
                .ImageUrl = "~/cyneVik/HKB/images/HKB_LandingCount_BarGraph.png"
            End With
            td_Data.Controls.Add(img_LandingCount_Graph_30Day)

            Dim tr_Spacer_3 As New TableRow()
            table_Main.Controls.Add(tr_Spacer_3)

            Dim td_Spacer_3 As New TableCell()
            With td_Spacer_3
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            End With
            tr_Spacer_3.Controls.Add(td_Spacer_3)

#End Region
        End Sub
#End Region

#Region "Record Errors"
        ''' <summary>
        ''' Appends one entry, holding a message and a stack trace, to a text log under the
        ''' application's cyneVik/HKB/logs folder. Any failure while writing is caught and dropped,
        ''' so logging never interrupts the caller.
        ''' </summary>
        Private Sub Record_HKB_Dashboard_Errors(ByVal ErrorMessage As String, ByVal StackTrace As String)
            Try
                ' MapPath turns the virtual path into a physical file path on the server, relative
                ' to the application root.
                Dim HKB_Landing_Control_Errors As String = Me.Context.Server.MapPath("~/cyneVik/HKB/logs/HKB_Landing_Control_Errors.txt")
                ' Round-tripping through a string strips the time from date_Stamp and gives
                ' time_Stamp the default date. When each one is concatenated as text, VB then
                ' shows only the date part of the first and only the time part of the second.
                Dim date_Stamp As Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                Dim time_Stamp As Date = CDate(Date.Now.ToString("HH:mm:ss"))
                ' Passing True opens the file for appending and creates it if it does not exist.
                Dim streamWriter_Errors As New System.IO.StreamWriter(HKB_Landing_Control_Errors, True)
                ' Each entry is written as two lines: the stamp and message, then the stack trace
                ' in square brackets.
                streamWriter_Errors.WriteLine(date_Stamp & " - " & time_Stamp & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
                streamWriter_Errors.Flush()
                streamWriter_Errors.Close()
                streamWriter_Errors = Nothing
            Catch ex As Exception
                ' The log itself cannot be written; nothing more can be recorded.
            End Try
        End Sub
#End Region


#End Region

#Region "get set parameters"
        ''' <summary>
        ''' Stored in view state, so a value set in markup or code survives postbacks. DefaultValue
        ''' is designer metadata only, and the getter returns the raw view state entry with no
        ''' fallback of its own.
        ''' </summary>
        <Bindable(True), Category("Program Localization"), Localizable(True), RefreshProperties(RefreshProperties.Repaint), DefaultValue("English")> _
        Property Localization() As _Localization
            Get
                Return ViewState("Localization")
            End Get
            Set(ByVal Value As _Localization)
                ViewState("Localization") = Value
            End Set
        End Property
        ''' <summary>
        ''' These string appearance properties all follow one pattern: the value is kept in view
        ''' state under the property's own name, and an unset entry reads back as an empty string
        ''' rather than Nothing.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for regular text")> _
        Property CssStyle_Text() As String
            Get
                Dim s As String = (ViewState("CssStyle_Text"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_Text") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for small text")> _
        Property CssStyle_MiniText() As String
            Get
                Dim s As String = (ViewState("CssStyle_MiniText"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_MiniText") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for labels with emphasis")> _
        Property CssStyle_LabelText() As String
            Get
                Dim s As String = (ViewState("CssStyle_LabelText"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_LabelText") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for Keyword Container Header label")> _
        Property CssStyle_Keyword_Label() As String
            Get
                Dim s As String = (ViewState("CssStyle_Keyword_Label"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_Keyword_Label") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("Font color for regular text")> _
        Property Text_FontColor() As String
            Get
                Dim s As String = (ViewState("Text_FontColor"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("Text_FontColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("font color for text that contains a value like a number")> _
        Property TextValue_FontColor() As String
            Get
                Dim s As String = (ViewState("TextValue_FontColor"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("TextValue_FontColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("Set the Background Color of the control")> _
        Property Background_Color() As String
            Get
                Dim s As String = (ViewState("Background_Color"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("Background_Color") = Value
            End Set
        End Property
        <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for Page Links")> _
        Property CssStyle_PageLinks() As String
            Get
                Dim s As String = (ViewState("CssStyle_PageLinks"))
                If s Is Nothing Then
                    Return String.Empty
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_PageLinks") = Value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the appearance properties above, an unset value reads back as the fixed color
        ''' #C0C0C0 rather than an empty string.
        ''' </summary>
        <Bindable(True), Category("Modal Progress Properties"), DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Property Modal_Progress_FontColor() As String
            Get
                Dim s As String = (ViewState("Modal_Progress_FontColor"))
                If s Is Nothing Then
                    Return "#C0C0C0"
                End If
                Return s
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_FontColor") = Value
            End Set
        End Property
#End Region

    End Class
End Namespace
