Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.ComponentModel
Imports System.Resources
Imports System.Globalization

Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Reflection


Namespace HKB_Project.cyneVik

    ''' <summary>
    ''' Server control that builds the dashboard layout in OnInit and fills the summary counts in
    ''' OnLoad on the first request. It redraws the landings graph on asynchronous postbacks from
    ''' the three graph view buttons.
    ''' </summary>
    <ToolboxData("<{0}:HKB_Dashboard_Control runat=server></{0}:HKB_Dashboard_Control>"), _
    DefaultProperty("Text")> _
    Public Class HKB_Dashboard_Control
        Inherits WebControl

        ''' <summary>
        ''' Values are fixed at 0, 1 and 2. Localization falls back to 0, English, when nothing is
        ''' stored.
        ''' </summary>
        Public Enum _Localization As Integer
            ''' <summary>
            ''' The numbers matter because the Localization getter casts a raw view state entry
            ''' straight to this enum, and a missing entry becomes 0, which is this first member.
            ''' Renumbering or reordering the members would change which resource set an unset
            ''' control loads.
            ''' </summary>
            English = 0
            Française = 1
            Español = 2
        End Enum

        ''' <summary>
        ''' Assigned by the Select Case in OnInit, and again in RenderDesignMode, from the
        ''' Localization value. OnInit hands this same reference to the progress template. It stays
        ''' Nothing when Localization holds a value outside the three enum members.
        ''' </summary>
        Private rm As Resources.ResourceManager
        ''' <summary>
        ''' Holds the culture that pairs with rm's resource set: en-US, fr-CA or es-MX. The date and
        ''' number formatting in OnLoad and in the report builders does not pass it, so that output
        ''' keeps the thread's culture.
        ''' </summary>
        Private ci As CultureInfo

        ''' <summary>
        ''' Created in OnInit, where it wraps panelContainer. module_HKB_Dashboard_Container adds
        ''' the three graph view triggers to its Triggers collection, so this panel must exist
        ''' before that builder runs.
        ''' </summary>
        Private updatePanel_HKB_Dashboard_Container As UpdatePanel

        ''' <summary>
        ''' Parent of every visible table. OnInit and the builders append to it in call order, so
        ''' the logo table, the status strip, the menu bar and the dashboard table render top to
        ''' bottom in the order their builders are called.
        ''' </summary>
        Private panelContainer As Panel

        Private lbl_SplashStatus As Label

        ''' <summary>
        ''' module_HKB_MainMenu creates these status labels during OnInit, so they are in place by
        ''' the time OnLoad writes the domain and landing total into them on the first request.
        ''' </summary>
        Private lbl_HKB_Landing_DomainName As Label
        Private lbl_HKB_Landing_PageLandings As Label
        Private lbl_HKB_Landing_BounceRate As Label

        ''' <summary>
        ''' These back the monthly rate, rank image and start date cells of the status strip. OnLoad
        ''' sets their text and image only when the request is not a postback.
        ''' </summary>
        Private lbl_Statisitcs_Field As Label
        Private img_Performance As Image
        Private lbl_FileDate_Field As Label

        ''' <summary>
        ''' The one cell that holds the dashboard, settings and administrator panels as siblings.
        ''' module_HKB_Dashboard_Container creates it. The settings and administrator builders add
        ''' to it, so called earlier they would dereference Nothing.
        ''' </summary>
        Private td_Dashboard_Container As TableCell

        ''' <summary>
        ''' Left half of the first dashboard row. It holds the caption and value labels for today's
        ''' direct, organic, paid and backlink counts.
        ''' </summary>
        Private panel_DB_Row1_Left As Panel
        ''' <summary>
        ''' Value labels for today's four landing counts. Each is created showing "0", and OnLoad
        ''' overwrites it with the count from the dashboard class, formatted with grouping.
        ''' </summary>
        Private lbl_WL_Direct_Landings_Field As Label
        Private lbl_WL_Organic_Landings_Field As Label
        Private lbl_WL_PayPerClicks_Field As Label
        Private lbl_WL_BackLinks_Field As Label

        ''' <summary>
        ''' Right half of the first dashboard row. It holds the landings graph and the three view
        ''' buttons under it.
        ''' </summary>
        Private panel_DB_Row1_Right As Panel

        ''' <summary>
        ''' The three collapsible report bodies, one per report. Each generate_Todays_* builder
        ''' clears one of them, refills it with per-record tables, and shrinks it from 360px to 46px
        ''' when there are no records.
        ''' </summary>
        Private panel_DB_C_LJR_Container As Panel
        Private panel_DB_C_PPC_Container As Panel
        Private panel_DB_C_BL_Container As Panel

        ''' <summary>
        ''' Left half of the crawler row, holding the captions and values for visits and crawled
        ''' pages.
        ''' </summary>
        Private panel_DB_Row3_Left As Panel
        ''' <summary>
        ''' Crawler value labels. They are created showing "0" and overwritten by OnLoad on the
        ''' first request.
        ''' </summary>
        Private lbl_CV_Crawler_Visits_Field As Label
        Private lbl_CV_Crawler_Pages_Field As Label

        ''' <summary>
        ''' Graph images, made ImageButtons so a click does a cross-page postback to a detail page.
        ''' OnLoad sets both ImageUrls from the chart class, and the three view handlers replace
        ''' only the landings one.
        ''' </summary>
        Private img_Website_Graph_Image As ImageButton
        Private img_Crawlers_Graph_Image As ImageButton
        '   view by Organic , Paid, and backlinks

        Private ib_Website_Graph_View_Organic As ImageButton
        ''' <summary>
        ''' Kept as fields, not locals, so whichever view handler runs can reach all three buttons.
        ''' It gives the pressed one its _1 image and the other two their _0 image.
        ''' </summary>
        Private ib_Website_Graph_View_PayPerClick As ImageButton
        Private ib_Website_Graph_View_Backlinks As ImageButton

        ''' <summary>
        ''' Right half of the crawler row, holding the crawler graph and an empty strip beneath it.
        ''' </summary>
        Private panel_DB_Row3_Right As Panel

        ''' <summary>
        ''' Builds nothing. Page is not set on a control until it joins a page's tree, and OnInit
        ''' needs Page.ClientScript and Page.Header, so the layout has to wait for Init.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ' Render this control to the output parameter specified.
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' Context is Nothing when a designer hosts the control. Calling RenderContents
            ' directly skips WebControl's outer tag, so CssClass, ToolTip and BackColor set on the
            ' control are not written on it. OnInit copies them onto the inner tables instead.
            If (Me.Context IsNot Nothing) Then
                '' The control is being used on a web page. ''
                Me.RenderContents(writer)
            Else
                '' A designer is using the control. ''
                Me.RenderDesignMode(writer)
            End If
        End Sub

        ''' <summary>
        ''' Builds the whole control tree on every request, postbacks included, so the dynamic
        ''' controls get the same IDs each time. View state is not loaded yet at Init, so
        ''' Localization, colours and CSS names read here take effect only when set before Init, as
        ''' in markup. The module calls below must keep their order. The settings, administrator and
        ''' report builders add into td_Dashboard_Container and the three report panels, and
        ''' module_HKB_Dashboard_Container creates those.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            ' The base call raises this control's Init event first. Everything after it tears down
            ' and rebuilds the child tree from scratch.
            MyBase.OnInit(e)

            ' Child controls already present, such as ones declared in markup, are dropped; the
            ' layout built below is the only content.
            Controls.Clear() ' clear everything in the control

            ' adds in a standard html comment to the resulting web page
            Dim aLiteralControl_HKB_Project As LiteralControl

            ' Shortcuts to the Client Script Manager - for registering clients scripts
            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            ' Check the Language ID and load the appropriate resource to provide the localized labels
            Dim tagResourceClass As System.Type = Me.GetType()

            ' An unset Localization reads as 0, which is English. A value outside the three cases
            ' leaves rm and ci unassigned.
            Select Case Localization
                ' The three branches differ only in resource base name and culture name. The base
                ' names are resolved inside the executing assembly, so each labels_* resource set
                ' must be compiled into it under the HKB_Project root.
                Case _Localization.English
                    rm = New ResourceManager("HKB_Project.labels_en", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("en-US")

                ' French pairs with the Canadian French culture rather than France's.
                Case _Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("fr-CA")

                ' Spanish pairs with the Mexican Spanish culture.
                Case _Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("es-MX")

            End Select

            ' Added straight to Controls, before the UpdatePanel. It therefore renders once, ahead
            ' of the dashboard markup, and is not part of what partial updates send back.
            aLiteralControl_HKB_Project = New LiteralControl()
            ' The trailing carriage return and line feed put the next piece of markup on its own
            ' line in the page source.
            aLiteralControl_HKB_Project.Text = "<!-- cyneVik HKB Project Dashboardistrator V2013 for ASP.NET -->" & Chr(13) + Chr(10)
            Controls.Add(aLiteralControl_HKB_Project)

            ' ---  Register the client-side resource script files
            ' Register Jquery
            If Not clientScriptManager.IsClientScriptIncludeRegistered(tagResourceClass, "jquery-1.8.2.min.js") Then
                ' Includes are written to the page in the order they are registered, so jQuery is
                ' registered ahead of the other scripts. Each resource name passed to
                ' GetWebResourceUrl must match an embedded resource exposed through a WebResource
                ' attribute in this assembly.
                clientScriptManager.RegisterClientScriptInclude("jquery-1.8.2.min.js", clientScriptManager.GetWebResourceUrl(tagResourceClass, _
                                                               "HKB_Project.jquery-1.8.2.min.js"))
            End If
            ' Register Dashboard Control Javascript
            If Not clientScriptManager.IsClientScriptIncludeRegistered(tagResourceClass, "jquery.dashboard.js") Then
                ' Loads the dashboard script from this assembly's embedded resources. The menu bar
                ' buttons call panel_Dashboard, panel_Settings and panel_Administrator in their
                ' OnClientClick, so those names must resolve among the scripts this page loads.
                clientScriptManager.RegisterClientScriptInclude("jquery.dashboard.js", clientScriptManager.GetWebResourceUrl(tagResourceClass, _
                                                               "HKB_Project.jquery.dashboard.js"))
            End If
            ' Register ColorSwap
            If Not clientScriptManager.IsClientScriptIncludeRegistered(tagResourceClass, "jquery.colorswap.js") Then
                ' Same include pattern for the colour swap script: the include key is the file
                ' name, and the resource name is that file name with the HKB_Project prefix.
                clientScriptManager.RegisterClientScriptInclude("jquery.colorswap.js", clientScriptManager.GetWebResourceUrl(tagResourceClass, _
                                                               "HKB_Project.jquery.colorswap.js"))
            End If
            ' The simplemodal include is registered last of the four, so its script tag follows
            ' jQuery's on the page.
            If Not clientScriptManager.IsClientScriptIncludeRegistered(tagResourceClass, "jquery.simplemodal.js") Then
                clientScriptManager.RegisterClientScriptInclude("jquery.simplemodal.js", clientScriptManager.GetWebResourceUrl(tagResourceClass, _
                                                               "HKB_Project.jquery.simplemodal.js"))
            End If

            ' Stylesheet link in the page header
            Dim aHtmlControl_Link As New HtmlLink()

            ' The ID names the link inside the header. The href starts with ~ and is resolved
            ' against the application root when the HtmlLink renders, so the stylesheet is served
            ' as an ordinary site file, not from the assembly.
            With aHtmlControl_Link
                .ID = "HKB_Style"
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With

            ' Page.Header is Nothing unless the page's head element has runat="server", so the
            ' host page needs one.
            Page.Header.Controls.Add(aHtmlControl_Link)

            ' --- Establish a default updatePanel for the entire control        
            ' --- Containers - the control has an established layout pattern of panels, tables, and cells.
            updatePanel_HKB_Dashboard_Container = New UpdatePanel
            ' IDs in this control are prefixed with Me.ID. When ID is unset, the prefix is empty
            ' and only the suffix is used.
            With updatePanel_HKB_Dashboard_Container
                ' Joined without a separator, unlike the other IDs, which start with an
                ' underscore. With the control ID "dash" this becomes
                ' "dashupdatePanel_HKB_Dashboard_Container".
                .ID = Me.ID & "updatePanel_HKB_Dashboard_Container"
                .ChildrenAsTriggers = True
                ' With Always and ChildrenAsTriggers, the panel re-renders on every asynchronous
                ' postback on the page, and postbacks from controls inside it are sent
                ' asynchronously.
                .UpdateMode = UpdatePanelUpdateMode.Always
            End With

            ' Added after the HTML comment literal, so the whole UpdatePanel renders between that
            ' comment and the progress indicator added next.
            Me.Controls.Add(updatePanel_HKB_Dashboard_Container)

            ' Modal Progress Indicator
            Dim updateProgress As New UpdateProgress()
            With updateProgress
                ' With the control ID "dash" this becomes "dash_UpdateProgress_Unified". Two
                ' instances need different IDs to keep their progress indicators apart.
                .ID = Me.ID & "_UpdateProgress_Unified"
                ' The progress template shows for asynchronous postbacks handled by this panel, so
                ' this must stay the panel's actual ID.
                .AssociatedUpdatePanelID = updatePanel_HKB_Dashboard_Container.ID

                ' These members belong to this control's own template instance, so no other
                ' instance of this control overwrites them as it initialises.
                Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
                ' cs and rsType give the template the same script manager and type that OnInit
                ' uses to build web resource URLs for this assembly.
                progressTemplate.cs = clientScriptManager
                progressTemplate.rsType = tagResourceClass

                ' Read through the properties, so any colour left unset reaches the template as
                ' its getter's fallback. An untouched control passes #404040 for the border,
                ' #000000 for the background, #C0C0C0 for the font and 101010 for the z-index.
                progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
                progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
                progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
                progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex

                ' rm is Nothing here when Localization matched none of the three languages.
                progressTemplate.rm = rm

                ' Assigned through ITemplate. The UpdateProgress instantiates it into its own
                ' container when it builds its children, so every setting copied above has to be
                ' in place before this assignment.
                Dim template As ITemplate = progressTemplate
                .ProgressTemplate = template
            End With

            ' Appended after the UpdatePanel, so the indicator's markup follows the panel's. It
            ' stays outside the panel's partial renders.
            Controls.Add(updateProgress)

            ' // -- add in the main container panel
            panelContainer = New Panel
            ' The ID follows the Me.ID prefix rule, for example "dash_panel_HKB_Container".
            With panelContainer
                .ID = Me.ID & "_panel_HKB_Container"
                ' Copies this control's Visible value at Init. A later change to Me.Visible still
                ' hides the whole control, because hidden parents do not render their children.
                .Visible = Me.Visible

                ' Unit.ToString() gives an empty string for an unset Width and "850px" for
                ' Width="850px". The same value is reused for the tables and cells below.
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                ' Centred text together with the auto side margin on the next line centre the
                ' container in its parent once it has a width.
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                ' A 1px solid black frame is drawn round the whole dashboard.
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")

            End With
            ' Everything visible in the dashboard lives inside this content container, so
            ' asynchronous postbacks re-render it. Controls added straight to Me.Controls stay
            ' outside.
            updatePanel_HKB_Dashboard_Container.ContentTemplateContainer.Controls.Add(panelContainer)

            ' This first table holds the logo row. After the builders return, OnInit also appends
            ' the 16px separator row to it.
            Dim aTable As Table = New Table()
            With aTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .CssClass = Me.CssClass
                .ToolTip = Me.ToolTip
                .BackColor = Me.BackColor
            End With
            panelContainer.Controls.Add(aTable)

            '' root row
            Dim aRow As TableRow = New TableRow()
            ' Single root row for the logo.
            aTable.Controls.Add(aRow)

            '' --- assign main container custom cell style properties
            Dim aCell As TableCell = New TableCell()
            ' The cell takes the same width string as the outer panel and a fixed 50px height for
            ' the logo.
            With aCell
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
            End With

            '' --- create the header logo link to the dashboard
            aRow.Controls.Add(aCell)
            ' With ImageUrl set, the HyperLink renders an image inside the anchor rather than link
            ' text.
            Dim hl_HKB_Logo_Link As New HyperLink()
            With hl_HKB_Logo_Link
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.HKB_Header_850x50.png")
                ' This NavigateUrl starts with "/" instead of "~", so it points at the server root
                ' whatever the application's virtual directory. The menu links built later use "~"
                ' instead.
                .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
                .ToolTip = "HKB Project Dashboard"
            End With
            aCell.Controls.Add(hl_HKB_Logo_Link)

            ''--------------------------

            '   Dashboard menu
            module_HKB_MainMenu()

            ''--------------------------

            '
            '   HKB Dashboard Interaction Buttons ------
            '
            module_HKB_Dashboard_MenuBar()

            ''--------------------------

            '   Primary Dashboard Container
            '                
            module_HKB_Dashboard_Container()

            ''--------------------------

            '   Settings container
            module_HKB_Dashboard_Settings()
            ''--------------------------

            '   Administrator container
            module_HKB_Dashboard_Administrators()

            '' --- separator row

            Dim aRow1 As TableRow = New TableRow()
            ' This separator row goes into the first table, which was added to panelContainer
            ' before the menu tables. It therefore renders directly under the logo row, not after
            ' the dashboard.
            aTable.Controls.Add(aRow1)

            '' --- assign main container custom cell style properties
            Dim aCell1 As TableCell = New TableCell()
            With aCell1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
            End With
            aRow1.Controls.Add(aCell1)

            ''''''''''''''''''''''''''''''''''

            generate_Todays_LJR_Report()

            ''''''''''''''''''''''''''''''''''

            generate_Todays_PPC_Report()

            ''''''''''''''''''''''''''''''''''

            generate_Todays_BL_Report()

            ''''''''''''''''''''''''''''''''''

            ' * Jquery Helpers

            module_HKB_Dashboard_Jquery_Helpers()

        End Sub

        ''' <summary>
        ''' Builds the top strip: a 2x2 grid of links to the report pages, and a status block with
        ''' domain, landings and bounce rate. It also holds a block with rank, landings per month
        ''' and start date. The labels kept in fields here are filled in OnLoad.
        ''' </summary>
        Private Sub module_HKB_MainMenu()

            ' Shortcuts to the Client Script Manager - for registering clients scripts

            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            'Key meta tagResourceClass is this instance of this control
            Dim tagResourceClass As System.Type = Me.GetType()

            '' --- Build the main menu                

            ' --- Containers - the control has an established layout pattern of panels, tables, and cells.
            Dim aTable As Table = New Table

            ' This strip table gets the control's CssClass and ToolTip, but unlike the logo table
            ' it does not get BackColor.
            With aTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .CssClass = Me.CssClass
                .ToolTip = Me.ToolTip
            End With
            ' Appended after the logo table, so this status strip renders directly beneath it.
            panelContainer.Controls.Add(aTable)

            '' root row
            Dim aRow6 As TableRow = New TableRow()
            ' The one row of this table gets three cells, added in order: the link grid, the
            ' status block and the rank block.
            aTable.Controls.Add(aRow6)

            '' --- assign main container cell style properties
            Dim aCell6 As TableCell = New TableCell()
            ' Left cell of the strip, sized 300 by 64 pixels to hold the 2 by 2 link grid built
            ' next.
            With aCell6
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "300px")
            End With
            aRow6.Controls.Add(aCell6)

            ''
            ''    Add in the rest of the dashboard now

            Dim aTable1 As New Table

            ' Two rows of two 150 by 32 cells fill this 300 by 64 table exactly.
            With aTable1
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "300px")
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
            End With
            aCell6.Controls.Add(aTable1)

            Dim aRow7 As TableRow = New TableRow()
            aTable1.Controls.Add(aRow7)

            ' Every grid cell is 150 by 32, a quarter of the inner table.
            Dim aCell9 As TableCell = New TableCell()
            With aCell9
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            aRow7.Controls.Add(aCell9)

            ' --- create the link to the landing page report
            Dim hl_LandingPage_Link As New HyperLink()
            ' The link IDs carry the Me.ID prefix. The ~ in NavigateUrl resolves against the
            ' application root, and Target _self keeps the navigation in the current window.
            With hl_LandingPage_Link
                .ID = Me.ID & "_hl_LandingPage_Link"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_Landings.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
                .Target = "_self"
                .ToolTip = "Examine actual current page landing results from search engines"
            End With
            aCell9.Controls.Add(hl_LandingPage_Link)

            ' Second cell of the first grid row, for the keyword report.
            Dim aCell10 As TableCell = New TableCell()
            With aCell10
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            aRow7.Controls.Add(aCell10)

            ' --- create the link to the keyword report
            Dim hl_Keywords_Link As New HyperLink()
            With hl_Keywords_Link
                .ID = Me.ID & "_hl_Keywords_Link"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_Keywords.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Keyword.aspx"
                .Target = "_self"
                .ToolTip = "This is a detailed view into the actual keywords used to locate your website."
            End With
            aCell10.Controls.Add(hl_Keywords_Link)

            ''-----------

            Dim aRow8 As TableRow = New TableRow()
            aTable1.Controls.Add(aRow8)

            ' First cell of the second grid row, for the crawler report.
            Dim aCell11 As TableCell = New TableCell()
            With aCell11
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            aRow8.Controls.Add(aCell11)

            ' --- create the link to the crawler report
            Dim hl_Crawlers_Link As New HyperLink()
            With hl_Crawlers_Link
                .ID = Me.ID & "_hl_Crawlers_Link"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_Crawlers.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
                .Target = "_self"
                .ToolTip = "Examine and confirm that your website is being crawled by search engines."
            End With
            aCell11.Controls.Add(hl_Crawlers_Link)

            ' Last grid cell, for the crawler defense page.
            Dim aCell12 As TableCell = New TableCell()
            With aCell12
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            aRow8.Controls.Add(aCell12)

            ' --- create the link to the crawler defense page
            Dim hl_Rampart_Link As New HyperLink()
            With hl_Rampart_Link
                .ID = Me.ID & "_hl_Rampart_Link"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_Rampart.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Rampart.aspx"
                .Target = "_self"
                .ToolTip = "This is a primitive defense system built into the HKB project, to protect your website from bad crawlers"
            End With
            aCell12.Controls.Add(hl_Rampart_Link)

            '
            '    Add in the actual Dashboard status report
            '
            Dim aCell7 As TableCell = New TableCell()
            ' Middle cell of the strip, 350px wide. Its background comes from the web resource
            ' handler, and the BackgroundImage style key wraps the URL in url(...) when the style
            ' is written.
            With aCell7
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "350px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.HKB_BG_StatusPanel_300x64.png"))
                .Style.Add("background-repeat", "no-repeat")
                ' Top alignment keeps the domain row at the top edge of the 64px cell instead of
                ' centring the block.
                .VerticalAlign = VerticalAlign.Top

            End With
            aRow6.Controls.Add(aCell7)

            ' main container'
            Dim aTable4 As Table = New Table

            ' 340px leaves room inside the 350px cell for the cell's 5px left padding.
            With aTable4
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "340px")
                .Attributes.Add("border", "0")
            End With
            aCell7.Controls.Add(aTable4)

            '' Domain row

            Dim aRow9 As TableRow = New TableRow()
            aTable4.Controls.Add(aRow9)

            ' Spans both the caption and value columns, so the domain name can use the full row
            ' width.
            Dim aCell17 As TableCell = New TableCell()
            With aCell17
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "22px")
                .Style.Add(HtmlTextWriterStyle.Width, "340")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            End With

            aRow9.Controls.Add(aCell17)

            ' Uses the emphasis CSS class and the regular text colour. The value labels below use
            ' TextValue_FontColor instead.
            Me.lbl_HKB_Landing_DomainName = New Label
            With Me.lbl_HKB_Landing_DomainName
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                ' Placeholder; OnLoad replaces it with the request host on the first request.
                .Text = "www.yourdomain.com"
            End With
            aCell17.Controls.Add(Me.lbl_HKB_Landing_DomainName)

            ''                
            '   Landing Page ROW
            ''

            Dim aRow2a As TableRow = New TableRow()
            aTable4.Controls.Add(aRow2a)

            ' The caption is written through the cell's Text, since this cell has no child
            ' controls. It is a fixed English string and is not read from rm.
            Dim aCell7a As TableCell = New TableCell()
            With aCell7a
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)

                .Text = "Direct Search Engine Page Landings:"

            End With
            aRow2a.Controls.Add(aCell7a)

            ' Right-aligned value cell for the landing total label added next.
            Dim aCell8a As TableCell = New TableCell()
            With aCell8a
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow2a.Controls.Add(aCell8a)

            ' OnLoad writes this label's text with a #,##0 format, so a total of zero still shows
            ' a digit.
            Me.lbl_HKB_Landing_PageLandings = New Label
            With Me.lbl_HKB_Landing_PageLandings
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                ' Placeholder; OnLoad replaces it with the formatted landing total.
                .Text = "15"
            End With
            aCell8a.Controls.Add(Me.lbl_HKB_Landing_PageLandings)

            ''

            Dim aRow3a As TableRow = New TableRow()
            aTable4.Controls.Add(aRow3a)

            ' Caption cell for the bounce rate row, styled like the landing caption above it.
            Dim aCell7b As TableCell = New TableCell()
            With aCell7b
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Direct Search Engine Bounce Rate:"

            End With
            aRow3a.Controls.Add(aCell7b)

            ' The bounce rate label is added to this cell below, and once the cell holds child
            ' controls it renders them instead of its Text. The "15" set here therefore does not
            ' appear.
            Dim aCell8b As TableCell = New TableCell()
            With aCell8b
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                .Text = "15"

            End With
            aRow3a.Controls.Add(aCell8b)

            ' The "0%" set here is what shows. The first-request block in OnLoad writes no value
            ' to this label.
            Me.lbl_HKB_Landing_BounceRate = New Label
            With Me.lbl_HKB_Landing_BounceRate
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                .Text = "0%"
            End With
            aCell8b.Controls.Add(Me.lbl_HKB_Landing_BounceRate)

            ''
            ''   PERFORMANCE INDICIES AND FINANCIAL GROWTH
            ''

            Dim aCell3 As TableCell = New TableCell()
            With aCell3
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With

            aRow6.Controls.Add(aCell3)

            ' main container'
            Dim aTable10 As Table = New Table

            ' The width is a percentage of the 200px cell, so the table is about 190px wide.
            With aTable10
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Attributes.Add("border", "0")
            End With
            aCell3.Controls.Add(aTable10)

            '   Site ranking row

            Dim aRow10 As TableRow = New TableRow()
            aTable10.Controls.Add(aRow10)

            ' Caption cells in this block take 70% of the width and value cells the remaining 30%,
            ' giving right-aligned values a fixed column.
            Dim aCell13 As TableCell = New TableCell()
            With aCell13
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Site Ranking:"
            End With
            aRow10.Controls.Add(aCell13)

            Dim aCell14 As TableCell = New TableCell()
            With aCell14
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            End With
            aRow10.Controls.Add(aCell14)

            ' AbsMiddle lines up the middle of the rank image with the middle of the surrounding
            ' text line.
            Me.img_Performance = New Image()
            With Me.img_Performance
                .ImageAlign = ImageAlign.AbsMiddle
                ' Starting image; OnLoad picks the rank image from the monthly rate and leaves
                ' this one only when no rank case matches.
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_10.png")
            End With
            aCell14.Controls.Add(Me.img_Performance)

            '   Landings per month row

            Dim aRow11 As TableRow = New TableRow()
            aTable10.Controls.Add(aRow11)

            Dim aCell15 As TableCell = New TableCell()
            With aCell15
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Landings / Month:"
            End With
            aRow11.Controls.Add(aCell15)

            Dim aCell16 As TableCell = New TableCell()
            With aCell16
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            aRow11.Controls.Add(aCell16)

            ' The colour is fixed to Gold, so TextValue_FontColor does not affect the monthly
            ' rate. OnLoad writes the rate as a plain integer with no grouping.
            Me.lbl_Statisitcs_Field = New Label()
            With Me.lbl_Statisitcs_Field
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
            End With
            aCell16.Controls.Add(Me.lbl_Statisitcs_Field)

            '   Start date row

            Dim aRow12 As TableRow = New TableRow()
            aTable10.Controls.Add(aRow12)

            Dim aCell18 As TableCell = New TableCell()
            With aCell18
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Start Date:"
            End With
            aRow12.Controls.Add(aCell18)

            Dim aCell19 As TableCell = New TableCell()
            With aCell19
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            aRow12.Controls.Add(aCell19)

            ' Also fixed to Gold. OnLoad writes the start date into this label with the MMM dd,
            ' yyyy pattern.
            Me.lbl_FileDate_Field = New Label()
            With Me.lbl_FileDate_Field
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
            End With
            aCell19.Controls.Add(Me.lbl_FileDate_Field)

        End Sub

        ''' <summary>
        ''' Builds the menu bar of three image buttons, each of which runs client code only.
        ''' </summary>
        Private Sub module_HKB_Dashboard_MenuBar()

            ' Shortcuts to the Client Script Manager - for registering clients scripts
            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            'Key meta tagResourceClass is this instance of this control
            Dim tagResourceClass As System.Type = Me.GetType()

            ''---
            Dim aHtmlGeneric_Li_Blank As HtmlGenericControl
            Dim aHtmlGeneric_Ul As HtmlGenericControl
            Dim aHtmlGeneric_Li_Settings As HtmlGenericControl
            Dim aHtmlGeneric_Li_Administrator As HtmlGenericControl

            ' --- Containers - the control has an established layout pattern of panels, tables, and cells.
            Dim aTable As New Table

            ' A single-cell table that carries the three menu buttons. It is appended below the
            ' status strip.
            With aTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .CssClass = Me.CssClass
                .ToolTip = Me.ToolTip
                .Attributes.Add("border", "0")
            End With
            panelContainer.Controls.Add(aTable)

            '' root row
            Dim aRow9 As TableRow = New TableRow()
            aTable.Controls.Add(aRow9)

            '' --- assign main container cell style properties
            Dim aCell9 As TableCell = New TableCell()
            ' A full-width dark bar. Bottom alignment sits the buttons on the lower edge of the
            ' 22px cell.
            With aCell9
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "22px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "2px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(40,40,40)")
                .VerticalAlign = VerticalAlign.Bottom
            End With
            aRow9.Controls.Add(aCell9)

            ' Create a List Object

            aHtmlGeneric_Ul = New HtmlGenericControl("ul")
            With aHtmlGeneric_Ul
                .Style.Add(HtmlTextWriterStyle.Padding, "0px")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px")
            End With
            aCell9.Controls.Add(aHtmlGeneric_Ul)

            '   Create a child list item
            aHtmlGeneric_Li_Blank = New HtmlGenericControl("li")
            ' Inline display with no list marker lays the items side by side as a row of buttons
            ' instead of a vertical bullet list.
            With aHtmlGeneric_Li_Blank
                .Style.Add(HtmlTextWriterStyle.Margin, "3px")
                .Style.Add(HtmlTextWriterStyle.ListStyleType, "none")
                .Style.Add(HtmlTextWriterStyle.Display, "inline")
            End With
            aHtmlGeneric_Ul.Controls.Add(aHtmlGeneric_Li_Blank)

            Dim ib_DB_MB_Blank As ImageButton
            ' First of the three menu buttons. Its ID follows the Me.ID prefix rule, giving
            ' "dash_ib_DB_MB_Blank" for the control ID "dash".
            ib_DB_MB_Blank = New ImageButton()
            With ib_DB_MB_Blank
                .ID = Me.ID & "_ib_DB_MB_Blank"
                ' All three buttons share this class name, so one CSS rule or script selector can
                ' address them together.
                .CssClass = "_menubar_button"
                ' Returning false cancels the submit the ImageButton would otherwise make, so a
                ' click runs only the client function and never posts back.
                .OnClientClick = "panel_Dashboard(this); return false;"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_Blank_0.png")
                .ToolTip = "HKB Project Dashboard"
            End With
            aHtmlGeneric_Li_Blank.Controls.Add(ib_DB_MB_Blank)

            '   Create a child list item
            aHtmlGeneric_Li_Settings = New HtmlGenericControl("li")
            With aHtmlGeneric_Li_Settings
                .Style.Add(HtmlTextWriterStyle.Margin, "2px")
                .Style.Add(HtmlTextWriterStyle.ListStyleType, "none")
                .Style.Add(HtmlTextWriterStyle.Display, "inline")
            End With
            aHtmlGeneric_Ul.Controls.Add(aHtmlGeneric_Li_Settings)

            Dim ib_DB_MB_Settings As ImageButton
            ' Second button. Its click calls panel_Settings with the button element as the
            ' argument, and never submits the form.
            ib_DB_MB_Settings = New ImageButton()
            With ib_DB_MB_Settings
                .ID = Me.ID & "_ib_DB_MB_Settings"
                .CssClass = "_menubar_button"
                .OnClientClick = "panel_Settings(this); return false;"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_Settings_0.png")
                .ToolTip = "HKB Project Settings and Parameters"
            End With
            aHtmlGeneric_Li_Settings.Controls.Add(ib_DB_MB_Settings)

            '   Create a child list item
            aHtmlGeneric_Li_Administrator = New HtmlGenericControl("li")
            With aHtmlGeneric_Li_Administrator
                .Style.Add(HtmlTextWriterStyle.Margin, "2px")
                .Style.Add(HtmlTextWriterStyle.ListStyleType, "none")
                .Style.Add(HtmlTextWriterStyle.Display, "inline")
            End With
            aHtmlGeneric_Ul.Controls.Add(aHtmlGeneric_Li_Administrator)

            Dim ib_DB_MB_Administrator As ImageButton
            ' Third button. Its click calls panel_Administrator the same way.
            ib_DB_MB_Administrator = New ImageButton()
            With ib_DB_MB_Administrator
                ' The ID is spelled "_ib_DB_MB_Adminstrator", so any client code that looks this
                ' button up by ID must use that exact spelling.
                .ID = Me.ID & "_ib_DB_MB_Adminstrator"
                .CssClass = "_menubar_button"
                .OnClientClick = "panel_Administrator(this); return false;"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_Administrator_0.png")
                .ToolTip = "Edit the list of HKB user names and passwords"
            End With
            aHtmlGeneric_Li_Administrator.Controls.Add(ib_DB_MB_Administrator)

        End Sub

        ''' <summary>
        ''' Builds the main dashboard panel. It holds three collapsible report sections, the landing
        ''' counts and graph, the crawler counts and graph, and a hidden help panel. It creates
        ''' td_Dashboard_Container and the three report panels, which later builders fill.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Container()

            ' Shortcuts to the Client Script Manager - for registering clients scripts
            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            'Key meta tagResourceClass is this instance of this control
            Dim tagResourceClass As System.Type = Me.GetType()

            ' --- Containers - the control has an established layout pattern of panels, tables, and cells.
            Dim aTable20 As New Table

            ' Outer table for the whole dashboard area. It is the last table the builders append
            ' to panelContainer; the settings and administrator builders add into
            ' td_Dashboard_Container instead.
            With aTable20
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .CssClass = Me.CssClass
                .ToolTip = Me.ToolTip
                .Attributes.Add("border", "0")
            End With
            panelContainer.Controls.Add(aTable20)

            '' root row
            Dim aRow20 As TableRow = New TableRow()
            aTable20.Controls.Add(aRow20)

            '' --- assign main container cell style properties
            Me.td_Dashboard_Container = New TableCell()
            ' 620px tall with a dark background. Top alignment keeps the visible panel at the top
            ' when it is shorter than the cell.
            With Me.td_Dashboard_Container
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "620px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(40,40,40)")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow20.Controls.Add(Me.td_Dashboard_Container)

            '' --- create the main dashboard panel
            Dim panel_Dashboard_Container As New Panel
            ' The visible one of the three panels in td_Dashboard_Container. The settings and
            ' administrator panels added after it start with display none.
            With panel_Dashboard_Container
                .ID = Me.ID & "_panel_Dashboard_Container"
                .Style.Add(HtmlTextWriterStyle.Display, "block")
            End With
            Me.td_Dashboard_Container.Controls.Add(panel_Dashboard_Container)

            ' Create the Main Table
            Dim aTable26 = New Table

            ' set the attributes of the main dashboard container
            With aTable26
                ' Two pixels of spacing and padding separate the two 400px half cells in each
                ' count and graph row below.
                .CellSpacing = 2
                .CellPadding = 2

                ' 800px wide and 585px tall. The auto side margins set below centre it in the
                ' 620px cell.
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "585px")

                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Attributes.Add("border", "0")
            End With
            panel_Dashboard_Container.Controls.Add(aTable26)

            ' Create a top RowSet
            Dim aTableRow27 As TableRow = New TableRow
            ' First row of aTable26, spanning both columns, and it holds the three report
            ' sections. The landing and crawler rows are appended to aTable26 afterwards, so they
            ' render below the reports.
            aTable26.Controls.Add(aTableRow27)

            Dim aTableCell30 As TableCell = New TableCell
            With aTableCell30
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aTableRow27.Controls.Add(aTableCell30)

            Dim aTable23 As Table = New Table

            ' Inner table for the reports. After a banner row, each report takes a header row of
            ' two cells and a body row, each followed by a spacer row.
            With aTable23
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Attributes.Add("border", "0")
            End With
            aTableCell30.Controls.Add(aTable23)

            ''''''''''''''''
            '' Landing Menu Bar          

            Dim aTableRow30 As TableRow = New TableRow()

            ' Banner row above the reports, drawn by the background image of its one spanning
            ' cell.
            aTable23.Controls.Add(aTableRow30)

            Dim aTableCell33 As TableCell = New TableCell()
            With aTableCell33
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                ' Background image served from the embedded resources and anchored at the top left
                ' of the cell.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_LandingReports.png"))
                .Style.Add("background-position", "top left")
            End With

            aTableRow30.Controls.Add(aTableCell33)

            '' ===================================================================

            Dim aTableRow33 As TableRow = New TableRow()

            ' Header row of the landing report: a 768px title cell and a 32px toggle cell, 800px
            ' together.
            aTable23.Controls.Add(aTableRow33)

            Dim aTableCell36 As TableCell = New TableCell()
            With aTableCell36
                .Style.Add(HtmlTextWriterStyle.Width, "768px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                ' Mid-grey header background, a shade lighter than the rgb(40,40,40) of the
                ' surrounding dashboard cell.
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

            End With
            aTableRow33.Controls.Add(aTableCell36)

            Dim lbl_Panel_DB_C_Row2_LJR_ReportName_Field As New Label()
            With lbl_Panel_DB_C_Row2_LJR_ReportName_Field
                ' The ID follows the Me.ID prefix rule, giving
                ' "dash_lbl_DB_C_Row2_LJR_ReportName_Field" for the control ID "dash".
                .ID = Me.ID & "_lbl_DB_C_Row2_LJR_ReportName_Field"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add("letter-spacing", "+1px")

                ' The date follows the thread's current culture, not the Localization setting.
                .Text = "Landing Journal Report for " & DateTime.Now.ToString("D")

            End With
            aTableCell36.Controls.Add(lbl_Panel_DB_C_Row2_LJR_ReportName_Field)

            ' Expand or collapse this report
            Dim aTableCell36a As TableCell = New TableCell()
            With aTableCell36a
                .Style.Add(HtmlTextWriterStyle.Width, "32px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "0px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

            End With
            aTableRow33.Controls.Add(aTableCell36a)

            ' Expand or collapse this report
            Dim img_Panel_DB_C_Row2_LJR_ReportName_Right_Expand As New Image()
            ' Starts on the expand icon. module_HKB_Dashboard_Jquery_Helpers also writes this
            ' expand URL and the matching collapse URL into hidden text boxes.
            With img_Panel_DB_C_Row2_LJR_ReportName_Right_Expand
                .ID = Me.ID & "_img_DB_C_Row2_LJR_ReportName_Right_Expand"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Expand_32.png")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                ' A pointer cursor marks the image as clickable. It is a plain Image with no
                ' server-side click, so any action on it happens in client script.
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                .ToolTip = "Click to expand or collapse the report container"
            End With
            aTableCell36a.Controls.Add(img_Panel_DB_C_Row2_LJR_ReportName_Right_Expand)

            '

            Dim aTableRow37 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow37)

            ' Body row of the landing report. The cell is 0px tall, so it adds no height while the
            ' panel inside it is hidden.
            Dim aTableCell40 As TableCell = New TableCell()
            With aTableCell40
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "0px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top

            End With
            aTableRow37.Controls.Add(aTableCell40)

            ' --- create the Daily Landing Report Container
            Me.panel_DB_C_LJR_Container = New Panel
            ' The ID follows the Me.ID prefix rule, for example "dash_panel_DB_C_LJR_Container".
            With Me.panel_DB_C_LJR_Container
                .ID = Me.ID & "_panel_DB_C_LJR_Container"

                ' Class name for the scrollbar styling. ScrollBars.Vertical makes the Panel write
                ' a vertical overflow style, so records beyond 360px scroll inside the box.
                .CssClass = "custom_scrollbar"
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                ' Fixed height with a vertical scrollbar; the report builder shrinks it to 46px
                ' when there are no records.
                .Style.Add(HtmlTextWriterStyle.Height, "360px")

                'Collapsed by default
                .Style.Add(HtmlTextWriterStyle.Display, "none")

                .ScrollBars = ScrollBars.Vertical
            End With
            aTableCell40.Controls.Add(Me.panel_DB_C_LJR_Container)

            '' 

            Dim aTableRow38 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow38)

            ' 6px spacer row between the landing report body and the paid report header.
            Dim aTableCell41 As TableCell = New TableCell()
            With aTableCell41
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "6px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            aTableRow38.Controls.Add(aTableCell41)

            '' ======================================================================   

            '    Paid Placement Report Progress goes here

            Dim aTableRow31 As TableRow = New TableRow()

            ' Paid report header row, laid out like the landing report's: a title cell plus a
            ' toggle cell.
            aTable23.Controls.Add(aTableRow31)

            Dim aTableCell34 As TableCell = New TableCell()
            With aTableCell34
                .Style.Add(HtmlTextWriterStyle.Width, "768px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

            End With
            aTableRow31.Controls.Add(aTableCell34)

            Dim lbl_Panel_DB_C_Row2_PPC_ReportName_Field As New Label()
            With lbl_Panel_DB_C_Row2_PPC_ReportName_Field
                ' Same ID scheme as the landing title, with PPC in place of LJR.
                .ID = Me.ID & "_lbl_DB_C_Row2_PPC_ReportName_Field"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add("letter-spacing", "+1px")

                ' D is the long date pattern. The title is fixed when the control tree is built
                ' during Init.
                .Text = "Paid Marketing Journal Report for " & DateTime.Now.ToString("D")

            End With
            aTableCell34.Controls.Add(lbl_Panel_DB_C_Row2_PPC_ReportName_Field)

            ' Expand or collapse this report

            Dim aTableCell34a As TableCell = New TableCell()
            With aTableCell34a
                .Style.Add(HtmlTextWriterStyle.Width, "32px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "0px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

            End With
            aTableRow31.Controls.Add(aTableCell34a)

            ' Expand or collapse this report
            Dim img_Panel_DB_C_Row2_PPC_ReportName_Right_Expand As New Image()
            With img_Panel_DB_C_Row2_PPC_ReportName_Right_Expand
                ' Toggle image for the paid report, starting on the same expand icon as the
                ' landing toggle.
                .ID = Me.ID & "_img_DB_C_Row2_PPC_ReportName_Right_Expand"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Expand_32.png")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                .ToolTip = "Click to expand or collapse the report container"
            End With
            aTableCell34a.Controls.Add(img_Panel_DB_C_Row2_PPC_ReportName_Right_Expand)

            '

            Dim aTableRow39 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow39)

            ' Body row for the paid report, 0px tall like the landing body row.
            Dim aTableCell42 As TableCell = New TableCell()
            With aTableCell42
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "0px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top

            End With
            aTableRow39.Controls.Add(aTableCell42)

            ' Filled by generate_Todays_PPC_Report. Same 800 by 360 scrolling box as the landing
            ' body, hidden until expanded.
            Me.panel_DB_C_PPC_Container = New Panel
            With Me.panel_DB_C_PPC_Container
                .ID = Me.ID & "_panel_DB_C_PPC_Container"

                .CssClass = "custom_scrollbar"
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "360px")

                'Collapsed by default
                .Style.Add(HtmlTextWriterStyle.Display, "none")

                .ScrollBars = ScrollBars.Vertical
            End With
            aTableCell42.Controls.Add(Me.panel_DB_C_PPC_Container)

            '

            Dim aTableRow40 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow40)

            ' Spacer between the paid report and the backlink report.
            Dim aTableCell43 As TableCell = New TableCell()
            With aTableCell43
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "6px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            aTableRow40.Controls.Add(aTableCell43)

            '''''''''''''''''''''''''''''''''''''''''''''''

            Dim aTableRow32 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow32)

            ' Backlink report header row, the third of the same title-plus-toggle pattern.
            Dim aTableCell35 As TableCell = New TableCell()
            With aTableCell35
                .Style.Add(HtmlTextWriterStyle.Width, "768px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")

            End With
            aTableRow32.Controls.Add(aTableCell35)

            Dim lbl_Panel_DB_C_Row2_BL_ReportName_Field As New Label()
            With lbl_Panel_DB_C_Row2_BL_ReportName_Field
                .ID = Me.ID & "_lbl_DB_C_Row2_BL_ReportName_Field"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add("letter-spacing", "+1px")

                ' Long date title for the backlink report, built the same way as the other two
                ' titles.
                .Text = "Backlink Journal Report for " & DateTime.Now.ToString("D")

            End With
            aTableCell35.Controls.Add(lbl_Panel_DB_C_Row2_BL_ReportName_Field)

            ' Expand or collapse this report
            Dim aTableCell35a As TableCell = New TableCell()
            With aTableCell35a
                .Style.Add(HtmlTextWriterStyle.Width, "32px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "0px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            End With
            aTableRow32.Controls.Add(aTableCell35a)

            ' Expand or collapse this report
            Dim img_Panel_DB_C_Row2_BL_ReportName_Right_Expand As New Image()
            With img_Panel_DB_C_Row2_BL_ReportName_Right_Expand
                ' Toggle image for the backlink report.
                .ID = Me.ID & "_img_DB_C_Row2_BL_ReportName_Right_Expand"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Expand_32.png")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                .ToolTip = "Click to expand or collapse the report container"
            End With
            aTableCell35a.Controls.Add(img_Panel_DB_C_Row2_BL_ReportName_Right_Expand)

            '

            Dim aTableRow41 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow41)

            Dim aTableCell44 As TableCell = New TableCell()
            With aTableCell44
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "0px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top

            End With
            aTableRow41.Controls.Add(aTableCell44)

            ' Filled by generate_Todays_BL_Report and hidden by default like the other two bodies.
            Me.panel_DB_C_BL_Container = New Panel
            With Me.panel_DB_C_BL_Container
                .ID = Me.ID & "_panel_DB_C_BL_Container"

                .CssClass = "custom_scrollbar"
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "360px")

                'Collapsed by default
                .Style.Add(HtmlTextWriterStyle.Display, "none")

                .ScrollBars = ScrollBars.Vertical
            End With
            aTableCell44.Controls.Add(Me.panel_DB_C_BL_Container)

            Dim aTableRow42 As TableRow = New TableRow()

            aTable23.Controls.Add(aTableRow42)

            ' 26px spacer that closes the report table, taller than the 6px spacers between
            ' reports.
            Dim aTableCell45 As TableCell = New TableCell()
            With aTableCell45
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

                .VerticalAlign = VerticalAlign.Top
            End With
            aTableRow42.Controls.Add(aTableCell45)

            '''''''''''''''''''''''''''''''''''''''''''
            '   Row 1 - landing counts and landing graph
            '''''''''''''''''''''''''''''''''''''''''''

            Dim aRow1 As TableRow = New TableRow()
            ' Second row of aTable26: two 400px cells, with the counts on the left and the
            ' landings graph on the right.
            aTable26.Controls.Add(aRow1)

            Dim aCell1 As TableCell = New TableCell()
            With aCell1
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow1.Controls.Add(aCell1)

            ' Fixed 400 by 290 box, the same size as the three other half panels in the two rows.
            Me.panel_DB_Row1_Left = New Panel
            With Me.panel_DB_Row1_Left
                .ID = Me.ID & "_panel_DB_Row1_Left"
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aCell1.Controls.Add(Me.panel_DB_Row1_Left)

            ' Holds a 32px banner row and a 258px body row, which add up to the panel's 290px.
            Dim aTable3 As New Table

            With aTable3
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            Me.panel_DB_Row1_Left.Controls.Add(aTable3)

            '
            '   Left column
            '

            Dim aRow As TableRow = New TableRow()
            aTable3.Controls.Add(aRow)

            Dim aCell As TableCell = New TableCell()
            With aCell
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                ' Banner image from the embedded resources, not repeated, anchored at the top
                ' left.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Landings_400x32.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            aRow.Controls.Add(aCell)

            Dim aRow_1 As TableRow = New TableRow()
            aTable3.Controls.Add(aRow_1)

            Dim aCell3_1 As TableCell = New TableCell()
            With aCell3_1
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "258px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow_1.Controls.Add(aCell3_1)

            ' Four 32px rows, one per count, inside the 258px body.
            Dim aTable3b As New Table

            With aTable3b
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With

            aCell3_1.Controls.Add(aTable3b)

            Dim aRow3b As TableRow = New TableRow()
            aTable3b.Controls.Add(aRow3b)

            ' Caption cell taking 70% of the row. The 30% value cell follows.
            Dim aCella3b As TableCell = New TableCell()
            With aCella3b
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow3b.Controls.Add(aCella3b)

            ' --- create the label - platform

            Dim lbl_WL_Direct_Landings_Label As New Label()
            With lbl_WL_Direct_Landings_Label
                ' Caption labels take an ID with the Me.ID prefix, as the value labels do.
                .ID = Me.ID & "_lbl_WL_Direct_Landings_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Direct URL Search Results"
            End With
            aCella3b.Controls.Add(lbl_WL_Direct_Landings_Label)

            Dim aCellb3b As TableCell = New TableCell()
            With aCellb3b
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow3b.Controls.Add(aCellb3b)

            ' Value labels are Gold and bold whatever TextValue_FontColor holds. OnLoad writes
            ' today's direct landing count here.
            Me.lbl_WL_Direct_Landings_Field = New Label()
            With Me.lbl_WL_Direct_Landings_Field
                .ID = Me.ID & "_lbl_WL_Direct_Landings_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "0"
            End With
            aCellb3b.Controls.Add(Me.lbl_WL_Direct_Landings_Field)

            ''
            Dim aRow3c As TableRow = New TableRow()
            ' Second count row: organic keyword landings.
            aTable3b.Controls.Add(aRow3c)

            Dim aCell3c As TableCell = New TableCell()
            With aCell3c
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow3c.Controls.Add(aCell3c)

            Dim lbl_WL_Organic_Landings_Label As New Label()
            With lbl_WL_Organic_Landings_Label
                .ID = Me.ID & "_lbl_WL_Organic_Landings_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "Organic Keyword Search Results"

            End With
            aCell3c.Controls.Add(lbl_WL_Organic_Landings_Label)

            Dim aCellb3c As TableCell = New TableCell()
            With aCellb3c
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow3c.Controls.Add(aCellb3c)

            ' OnLoad writes today's organic count here, with #,### grouping for positive counts.
            Me.lbl_WL_Organic_Landings_Field = New Label()
            With Me.lbl_WL_Organic_Landings_Field
                .ID = Me.ID & "_lbl_WL_Organic_Landings_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "0"

            End With
            aCellb3c.Controls.Add(Me.lbl_WL_Organic_Landings_Field)

            ''''''''''''''''''''''

            Dim aRow3b3a As TableRow = New TableRow()
            ' Third count row: pay per click landings.
            aTable3b.Controls.Add(aRow3b3a)

            Dim aCell3b3a As TableCell = New TableCell()
            With aCell3b3a
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow3b3a.Controls.Add(aCell3b3a)

            Dim lbl_WL_PayPerClicks_Label As New Label()
            With lbl_WL_PayPerClicks_Label
                .ID = Me.ID & "_lbl_WL_PayPerClicks_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "Pay Per Click Marketing"

            End With
            aCell3b3a.Controls.Add(lbl_WL_PayPerClicks_Label)

            Dim aCellb3b3a As TableCell = New TableCell()
            With aCellb3b3a
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow3b3a.Controls.Add(aCellb3b3a)

            ' OnLoad writes today's pay per click count here.
            Me.lbl_WL_PayPerClicks_Field = New Label()
            With Me.lbl_WL_PayPerClicks_Field
                .ID = Me.ID & "_lbl_WL_PayPerClicks_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "0"

            End With
            aCellb3b3a.Controls.Add(Me.lbl_WL_PayPerClicks_Field)

            ''

            Dim aRow3b3b As TableRow = New TableRow()
            ' Fourth count row: backlinks.
            aTable3b.Controls.Add(aRow3b3b)

            Dim aCell3b3b As TableCell = New TableCell()
            With aCell3b3b
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow3b3b.Controls.Add(aCell3b3b)

            Dim lbl_WL_BackLinks_Label As New Label()
            With lbl_WL_BackLinks_Label
                .ID = Me.ID & "_lbl_WL_BackLinks_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "Backlinks that you created"

            End With
            aCell3b3b.Controls.Add(lbl_WL_BackLinks_Label)

            Dim aCellb3b3b As TableCell = New TableCell()
            With aCellb3b3b
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow3b3b.Controls.Add(aCellb3b3b)

            ' OnLoad writes today's backlink count here.
            Me.lbl_WL_BackLinks_Field = New Label()
            With Me.lbl_WL_BackLinks_Field
                .ID = Me.ID & "_lbl_WL_BackLinks_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

                .Text = "0"

            End With
            aCellb3b3b.Controls.Add(Me.lbl_WL_BackLinks_Field)

            '
            '   Right column
            '

            Dim aCell2 As TableCell = New TableCell()
            ' Right cell of the landing row, the same 400 by 290 as the left.
            With aCell2
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow1.Controls.Add(aCell2)

            Me.panel_DB_Row1_Right = New Panel
            With Me.panel_DB_Row1_Right
                .ID = Me.ID & "_panel_DB_Row1_Right"
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aCell2.Controls.Add(Me.panel_DB_Row1_Right)

            ' Same banner-plus-body layout as the left half: a 32px banner and a 258px body.
            Dim aTable1 As New Table

            With aTable1
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            Me.panel_DB_Row1_Right.Controls.Add(aTable1)

            Dim aRow_2 As TableRow = New TableRow()
            aTable1.Controls.Add(aRow_2)

            Dim aCell2_cell1 As TableCell = New TableCell()
            With aCell2_cell1
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
                ' Graph banner image, anchored at the top right rather than the top left.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_LandingsGraph_400x32.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top Right")
            End With
            aRow_2.Controls.Add(aCell2_cell1)

            Dim aRow_2_3 As TableRow = New TableRow()
            aTable1.Controls.Add(aRow_2_3)

            Dim aCell2_cell1_3 As TableCell = New TableCell()
            With aCell2_cell1_3
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "258px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top Right")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow_2_3.Controls.Add(aCell2_cell1_3)

            ' The body splits into a 214px graph row and an 18px row for the three view buttons.
            Dim aTable1_2 As New Table

            With aTable1_2
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")

            End With

            aCell2_cell1_3.Controls.Add(aTable1_2)

            Dim aRow1_2 As TableRow = New TableRow()
            aTable1_2.Controls.Add(aRow1_2)

            Dim aCell1_2 As TableCell = New TableCell()
            With aCell1_2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "214px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow1_2.Controls.Add(aCell1_2)

            ' --- create the landings graph image button
            Me.img_Website_Graph_Image = New ImageButton
            ' The ~ path is a site file, not an embedded resource. OnLoad and the view handlers
            ' replace it with the chart class's URL, and on postbacks the replaced URL is restored
            ' from view state as long as view state is enabled.
            With Me.img_Website_Graph_Image
                .ID = Me.ID & "_img_Website_Graph_Image"
                .ImageUrl = "~/cyneVik/HKB/images/HKB_DB_Website_Graph.png"
                ' Clicking the graph posts the whole form to the landing page as a cross-page
                ' postback instead of back to this page.
                .PostBackUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
                .ToolTip = "View detailed reports about landings"
            End With
            aCell1_2.Controls.Add(Me.img_Website_Graph_Image)

            Dim aRow1_3 As TableRow = New TableRow()
            aTable1_2.Controls.Add(aRow1_3)

            Dim aCell1_3 As TableCell = New TableCell()
            With aCell1_3
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")
            End With
            aRow1_3.Controls.Add(aCell1_3)

            ' --- create ImageButtons to toggle the Website Graph view

            Me.ib_Website_Graph_View_Organic = New ImageButton()
            ' Created showing its _1 image, marking organic as the starting view. PayPerClick and
            ' Backlinks start on their _0 images.
            With Me.ib_Website_Graph_View_Organic
                .ID = Me.ID & "_ib_Website_Graph_View_Organic"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Organic_1.png")
                ' Returning true lets the ImageButton's postback go ahead, and the UpdatePanel
                ' sends it asynchronously.
                .OnClientClick = "return true;"
                ' Handlers attached in code do not carry over between requests. The Click event is
                ' raised only because OnInit re-creates this button with the same ID and hooks the
                ' handler again before postback events run.
                AddHandler .Click, AddressOf ib_Website_Graph_View_Organic_Click
            End With
            aCell1_3.Controls.Add(Me.ib_Website_Graph_View_Organic)

            ' One trigger per view button, each linking that button's click to an asynchronous
            ' postback of the dashboard panel.
            Dim aAsyncPostBackTrigger1 As New AsyncPostBackTrigger()
            With aAsyncPostBackTrigger1
                ' Must equal the ID given to the button above, or the trigger does not refer to
                ' it.
                .ControlID = Me.ID & "_ib_Website_Graph_View_Organic"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Dashboard_Container.Triggers.Add(aAsyncPostBackTrigger1)

            ' Second view button. Its handler redraws the landings graph from pay per click data.
            Me.ib_Website_Graph_View_PayPerClick = New ImageButton()
            With Me.ib_Website_Graph_View_PayPerClick
                .ID = Me.ID & "_ib_Website_Graph_View_PayPerClick"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_PayPerClick_0.png")
                .OnClientClick = "return true;"
                ' Hooked again on every request, for the same reason given for the Organic button.
                AddHandler .Click, AddressOf ib_Website_Graph_View_PayPerClick_Click
            End With
            aCell1_3.Controls.Add(Me.ib_Website_Graph_View_PayPerClick)

            ' Trigger for the PayPerClick button. Its ControlID has to track the button ID above.
            Dim aAsyncPostBackTrigger2 As New AsyncPostBackTrigger()
            With aAsyncPostBackTrigger2
                .ControlID = Me.ID & "_ib_Website_Graph_View_PayPerClick"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Dashboard_Container.Triggers.Add(aAsyncPostBackTrigger2)

            ' Third view button, for backlink data.
            Me.ib_Website_Graph_View_Backlinks = New ImageButton()
            With Me.ib_Website_Graph_View_Backlinks
                .ID = Me.ID & "_ib_Website_Graph_View_Backlinks"
                .ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Backlinks_0.png")
                .OnClientClick = "return true;"
                AddHandler .Click, AddressOf ib_Website_Graph_View_Backlinks_Click
            End With
            aCell1_3.Controls.Add(Me.ib_Website_Graph_View_Backlinks)

            ' Trigger for the Backlinks button, built the same way.
            Dim aAsyncPostBackTrigger3 As New AsyncPostBackTrigger()
            With aAsyncPostBackTrigger3
                .ControlID = Me.ID & "_ib_Website_Graph_View_Backlinks"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Dashboard_Container.Triggers.Add(aAsyncPostBackTrigger3)

            '''''''''''''''''''''''''''''''''''''''''''
            '   Row 3 - crawler counts and crawler graph
            '''''''''''''''''''''''''''''''''''''''''''

            Dim aRow4 As TableRow = New TableRow()
            ' Third row of aTable26: the crawler counts on the left and the crawler graph on the
            ' right.
            aTable26.Controls.Add(aRow4)

            Dim aCell4 As TableCell = New TableCell()
            With aCell4
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow4.Controls.Add(aCell4)

            ' Crawler counts half, the same fixed size as the landing halves.
            Me.panel_DB_Row3_Left = New Panel
            With Me.panel_DB_Row3_Left
                .ID = Me.ID & "_panel_DB_Row3_Left"
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aCell4.Controls.Add(Me.panel_DB_Row3_Left)

            Dim aTable4a As New Table

            With aTable4a
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            Me.panel_DB_Row3_Left.Controls.Add(aTable4a)

            Dim aRow4_1 As TableRow = New TableRow()
            aTable4a.Controls.Add(aRow4_1)

            Dim aCell4_1 As TableCell = New TableCell()
            With aCell4_1
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                ' Crawler banner image, anchored at the top left.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Crawlers_400x32.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            aRow4_1.Controls.Add(aCell4_1)

            Dim aRow4_2 As TableRow = New TableRow()
            aTable4a.Controls.Add(aRow4_2)

            Dim aCell4_2 As TableCell = New TableCell()
            With aCell4_2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "258px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow4_2.Controls.Add(aCell4_2)

            ' Two 32px rows inside the 258px body: crawler visits and crawled pages.
            Dim aTable4_2 As New Table

            With aTable4_2
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            aCell4_2.Controls.Add(aTable4_2)

            Dim aRow4_3 As TableRow = New TableRow()
            aTable4_2.Controls.Add(aRow4_3)

            Dim aCell4_3 As TableCell = New TableCell()
            With aCell4_3
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow4_3.Controls.Add(aCell4_3)

            Dim lbl_CV_Crawler_Visits_Label As New Label()
            With lbl_CV_Crawler_Visits_Label
                .ID = Me.ID & "_lbl_CV_Crawler_Visits_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Search Engine Crawler Visits"
            End With
            aCell4_3.Controls.Add(lbl_CV_Crawler_Visits_Label)

            Dim aCell4_3b As TableCell = New TableCell()
            With aCell4_3b
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow4_3.Controls.Add(aCell4_3b)

            ' OnLoad writes today's crawler visit count here.
            Me.lbl_CV_Crawler_Visits_Field = New Label()
            With Me.lbl_CV_Crawler_Visits_Field
                .ID = Me.ID & "_lbl_CV_Crawler_Visits_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "0"
            End With
            aCell4_3b.Controls.Add(Me.lbl_CV_Crawler_Visits_Field)

            Dim aRow4_4a As TableRow = New TableRow()
            aTable4_2.Controls.Add(aRow4_4a)

            Dim aCell4_4a As TableCell = New TableCell()
            With aCell4_4a
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow4_4a.Controls.Add(aCell4_4a)

            Dim lbl_CV_Crawler_Pages_Label As New Label()
            With lbl_CV_Crawler_Pages_Label
                .ID = Me.ID & "_lbl_CV_Crawler_Pages_Label"
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Website Pages Crawled"
            End With
            aCell4_4a.Controls.Add(lbl_CV_Crawler_Pages_Label)

            Dim aCell4_4b As TableCell = New TableCell()
            With aCell4_4b
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            aRow4_4a.Controls.Add(aCell4_4b)

            ' OnLoad writes today's crawled page count here.
            Me.lbl_CV_Crawler_Pages_Field = New Label()
            With Me.lbl_CV_Crawler_Pages_Field
                .ID = Me.ID & "_lbl_CV_Crawler_Pages_Field"
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "0"
            End With
            aCell4_4b.Controls.Add(Me.lbl_CV_Crawler_Pages_Field)

            Dim aCell4_Cell1 As TableCell = New TableCell()
            With aCell4_Cell1
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow4.Controls.Add(aCell4_Cell1)

            ' Right half of the crawler row, holding the crawler graph.
            Me.panel_DB_Row3_Right = New Panel
            With Me.panel_DB_Row3_Right
                .ID = Me.ID & "_panel_DB_Row3_Right"
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aCell4_Cell1.Controls.Add(Me.panel_DB_Row3_Right)

            Dim aTable4 As New Table

            With aTable4
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With

            Me.panel_DB_Row3_Right.Controls.Add(aTable4)

            Dim aRow4_6 As TableRow = New TableRow()
            aTable4.Controls.Add(aRow4_6)

            Dim aCell4_6 As TableCell = New TableCell()
            With aCell4_6
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_CrawlersGraph_400x32.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top Right")
            End With
            aRow4_6.Controls.Add(aCell4_6)

            Dim aRow4_7 As TableRow = New TableRow()
            aTable4.Controls.Add(aRow4_7)

            Dim aCell4_7 As TableCell = New TableCell()
            With aCell4_7
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "258px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "Right")
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top Right")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow4_7.Controls.Add(aCell4_7)

            ' The body splits into a 214px graph row and an 18px row.
            Dim aTable4_7 As New Table

            With aTable4_7
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            aCell4_7.Controls.Add(aTable4_7)

            Dim aRow4_4 As TableRow = New TableRow()
            aTable4_7.Controls.Add(aRow4_4)

            Dim aCell2_4 As TableCell = New TableCell()
            With aCell2_4
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "214px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow4_4.Controls.Add(aCell2_4)

            ' --- create the crawler graph image button

            Me.img_Crawlers_Graph_Image = New ImageButton
            ' Same pattern as the landings graph: a site file placeholder that OnLoad replaces,
            ' and a click that posts to the crawler page. No view handler changes this image.
            With Me.img_Crawlers_Graph_Image
                .ID = Me.ID & "_img_Crawlers_Graph_Image"
                .ImageUrl = "~/cyneVik/HKB/images/HKB_DB_Crawler_Graph.png"
                .PostBackUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
                .ToolTip = "View detailed reports about crawlers"
            End With
            aCell2_4.Controls.Add(Me.img_Crawlers_Graph_Image)

            Dim aRow4_5 As TableRow = New TableRow()
            aTable4_7.Controls.Add(aRow4_5)

            ' The 18px row under the crawler graph stays empty; no view buttons are built for the
            ' crawler graph.
            Dim aCell4_5 As TableCell = New TableCell()
            With aCell4_5
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            aRow4_5.Controls.Add(aCell4_5)

            ''' ========================================
            '   Help container

            Dim panel_HKB_Dashboard_Help_Container As New Panel
            ' A 500 by 400 dark panel with a grey border, hidden with display none. Nothing in
            ' this class changes that display value.
            With panel_HKB_Dashboard_Help_Container
                .ID = Me.ID & "_panel_HKB_Dashboard_Help_Container"
                .Style.Add(HtmlTextWriterStyle.Width, "500px")
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
                .Style.Add(HtmlTextWriterStyle.Display, "none")

                .Style.Add("border", "solid 2px rgb(80,80,80)")

            End With
            ' Added to Me.Controls, outside the UpdatePanel, so asynchronous postbacks do not
            ' re-render it.
            Me.Controls.Add(panel_HKB_Dashboard_Help_Container)

            ' Create the Main Table
            Dim aTable4b = New Table

            With aTable4b
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            panel_HKB_Dashboard_Help_Container.Controls.Add(aTable4b)

            Dim aRow4b As TableRow = New TableRow()
            aTable4b.Controls.Add(aRow4b)

            Dim aCell4b As TableCell = New TableCell()
            With aCell4b
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                ' The help banner is drawn by a background image in a 46px header row.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.HKB_Dashboard_Help_Banner.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            aRow4b.Controls.Add(aCell4b)

            Dim aRow5b As TableRow = New TableRow()
            aTable4b.Controls.Add(aRow5b)

            Dim aCell5b As TableCell = New TableCell()
            With aCell5b
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
                .VerticalAlign = VerticalAlign.Top
            End With
            aRow5b.Controls.Add(aCell5b)

            ' Content panel of the help box, 354px tall to fill the rest of the 400px. This class
            ' adds nothing to it.
            Dim panel_HKB_Dashboard_Help_Content As New Panel
            With panel_HKB_Dashboard_Help_Content
                .ID = Me.ID & "_panel_HKB_Dashboard_Help_Content"
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
            End With
            aCell5b.Controls.Add(panel_HKB_Dashboard_Help_Content)

        End Sub

        ''' <summary>
        ''' Adds a hidden settings panel beside the dashboard panel. It must run after
        ''' module_HKB_Dashboard_Container, which creates td_Dashboard_Container.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Settings()

            ' A hidden sibling of the dashboard panel inside td_Dashboard_Container, starting with
            ' display none.
            Dim panel_Dashboard_Settings_Container As New Panel
            With panel_Dashboard_Settings_Container
                .ID = Me.ID & "_panel_Dashboard_Settings_Container"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            Me.td_Dashboard_Container.Controls.Add(panel_Dashboard_Settings_Container)

            ' The same 800 by 585 centred size as the dashboard's main table.
            Dim aTable As New Table
            With aTable
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "585px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Attributes.Add("border", "0")
            End With
            panel_Dashboard_Settings_Container.Controls.Add(aTable)

            Dim aRow As TableRow = New TableRow()
            aTable.Controls.Add(aRow)

            ' One empty 400 by 290 cell. The builder adds no further content to this panel.
            Dim aCell As TableCell = New TableCell()
            With aCell
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aRow.Controls.Add(aCell)

        End Sub

        ''' <summary>
        ''' Adds a hidden administrator panel beside the dashboard panel. It must run after
        ''' module_HKB_Dashboard_Container, which creates td_Dashboard_Container.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Administrators()

            ' A hidden sibling of the dashboard panel, laid out the same way as the settings
            ' panel.
            Dim panel_Dashboard_Admin_Container As New Panel
            With panel_Dashboard_Admin_Container
                .ID = Me.ID & "_panel_Dashboard_Admin_Container"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            Me.td_Dashboard_Container.Controls.Add(panel_Dashboard_Admin_Container)

            Dim aTable As New Table
            With aTable
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "800px")
                .Style.Add(HtmlTextWriterStyle.Height, "585px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Attributes.Add("border", "0")
            End With
            panel_Dashboard_Admin_Container.Controls.Add(aTable)

            Dim aRow As TableRow = New TableRow()
            aTable.Controls.Add(aRow)

            ' As in the settings panel, the single cell stays empty.
            Dim aCell As TableCell = New TableCell()
            With aCell
                .Style.Add(HtmlTextWriterStyle.Width, "400px")
                .Style.Add(HtmlTextWriterStyle.Height, "290px")
            End With
            aRow.Controls.Add(aCell)

        End Sub

        ''' <summary>
        ''' Adds hidden text boxes carrying the web resource URLs of the expand and collapse images,
        ''' so client script can read URLs that only the server can build.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Jquery_Helpers()

            ' Shortcuts to the Client Script Manager - for registering clients scripts
            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            Dim panel_Jquery_Helpers As Panel

            'Key meta tagResourceClass is this instance of this control
            Dim tagResourceClass As System.Type = Me.GetType()

            ' No ID is set on this wrapper, so it renders without an id attribute. Only the text
            ' boxes inside carry IDs.
            panel_Jquery_Helpers = New Panel
            With panel_Jquery_Helpers
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            ' Outside the UpdatePanel, so these fields keep their first rendering across
            ' asynchronous postbacks.
            Me.Controls.Add(panel_Jquery_Helpers)

            ' hidden fields holding the expand and collapse image urls for the client script
            Dim txt_Expand32_Field As New TextBox()
            ' After the Me.ID prefix the ID ends in "_txt_Dashboard_JQuery_Expand32_Field". Client
            ' code that reads it has to build the same string.
            With txt_Expand32_Field
                .ID = Me.ID & "_txt_Dashboard_JQuery_Expand32_Field"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                ' Holds the web resource URL of the expand icon, the same URL the three report
                ' toggles start with.
                .Text = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Expand_32.png")
            End With
            panel_Jquery_Helpers.Controls.Add(txt_Expand32_Field)

            Dim txt_Collapse32_Field As New TextBox()
            With txt_Collapse32_Field
                .ID = Me.ID & "_txt_Dashboard_JQuery_Collapse32_Field"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                ' Holds the web resource URL of the collapse icon. No server-built control starts
                ' with this image.
                .Text = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.img_DB_Collapse_32.png")
            End With
            panel_Jquery_Helpers.Controls.Add(txt_Collapse32_Field)

        End Sub

        ''' <summary>
        ''' Called from Render when Context is Nothing. It clears the child controls, picks rm and
        ''' ci from Localization as OnInit does, and rebuilds the tree as a single HTML comment
        ''' literal.
        ''' </summary>
        Private Sub RenderDesignMode(ByVal writer As HtmlTextWriter)

            ' Drops whatever OnInit or the design surface had placed in Controls before this
            ' point.
            Me.Controls.Clear()

            Dim aLiteralControl_HKB_Project As LiteralControl
            Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript

            Select Case Localization
                Case _Localization.English
                    rm = New ResourceManager("HKB_Project.labels_en", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("en-US")

                Case _Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("fr-CA")

                Case _Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", System.Reflection.Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("es-MX")

            End Select

            aLiteralControl_HKB_Project = New LiteralControl()
            ' vbCrLf is the same carriage return and line feed pair that OnInit writes with
            ' Chr(13) + Chr(10).
            aLiteralControl_HKB_Project.Text = "<!-- cyneVik HKB Project Login V2013 for ASP.NET -->" & vbCrLf
            Me.Controls.Add(aLiteralControl_HKB_Project)

        End Sub

        ''' <summary>
        ''' On every request, this sends signed-out visitors to the login page. On the first
        ''' request it then fills the counts, rank, dates and graph images.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            ' The base call raises the Load event first; the session check and the first-request
            ' block follow it.
            MyBase.OnLoad(e)

            ' Only signed in users may view the dashboard, on postbacks as well
            If HttpContext.Current.Session("HKB_Login") Is Nothing OrElse HttpContext.Current.Session("HKB_Login") = False Then
                ' The URL is only a file name, so it resolves against the folder of the current
                ' request. The login page must sit in the same folder as the page hosting this
                ' control.
                HttpContext.Current.Response.Redirect("HKB_Login.aspx")
            End If

            ' Everything below runs only on the first request; postbacks rebuild the controls in
            ' OnInit without repeating this block.
            If Not Me.Page.IsPostBack Then

                ' Every value in this block is set after view state tracking has begun. On
                ' postbacks the labels and images therefore come back from view state instead of
                ' from these queries, as long as view state is enabled.
                Dim clientScriptManager As ClientScriptManager = Me.Page.ClientScript
                Dim daysRunning As Integer
                Dim dashboard As HKB_Dashboard_Class
                Dim charts As HKB_Dashboard_Charts_Class
                Dim runningSpan As TimeSpan
                Dim host As String
                Dim landings As HKB_Landings_Class
                Dim landingsPerMonth As Integer
                Dim sessionQ1 As String
                Dim crawlerPages, crawlerVisits, totalLandings, backlinks, directLandings, organicLandings, payPerClicks As Integer
                Dim tagResourceClass As System.Type = Me.GetType()

                sessionQ1 = Nothing

                ' The visitor is signed in: the check at the top of OnLoad has redirected anyone
                ' else, and Response.Redirect ends the request.
                sessionQ1 = CStr(HttpContext.Current.Session("HKB_Q1"))

                ' The total landing count comes from the landings class. The six daily counts come
                ' from the dashboard class further down.
                landings = New HKB_Landings_Class()
                totalLandings = landings.get_TotalLanding_Count()
                ' #,##0 always keeps one digit, so a total of 0 shows as "0". Under a culture with
                ' comma grouping, 12345 shows as "12,345".
                Me.lbl_HKB_Landing_PageLandings.Text = String.Format("{0:#,##0}", totalLandings)

                Dim startDate As DateTime
                Dim today As DateTime
                runningSpan = Nothing
                daysRunning = 0
                landingsPerMonth = 0

                ' Read from the same landings object before its reference is released. The start
                ' date feeds both the monthly rate and the start date label.
                startDate = landings.get_StartDate()
                landings = Nothing

                today = DateTime.Now
                runningSpan = today.Subtract(startDate)
                ' Days counts whole elapsed days only, so 36 hours after the start date gives 1. A
                ' start date later than now makes this negative, and the rate with it.
                daysRunning = runningSpan.Days

                ' Within the first day daysRunning is 0, so the quotient is infinity, or NaN when
                ' there are no landings either. CInt throws OverflowException on both, and the
                ' catch leaves the rate at 0.
                Try
                    ' The division is floating point and done before the multiply, so short runs
                    ' are not truncated to zero. Example: 100 landings over 7 days gives 100 / 7 *
                    ' 30 = 428.57, which CInt rounds to 429.
                    landingsPerMonth = CInt(totalLandings / daysRunning * 30)
                Catch ex As Exception
                    landingsPerMonth = 0
                End Try

                ' Cases are tested top down and each bound is exclusive. A rate of 600 is not <
                ' 600, so it lands on rank 6, and a negative rate takes rank 1.
                Select Case landingsPerMonth
                    ' Example: the 429 landings per month from the worked rate fails < 50, < 100,
                    ' < 200 and < 400, then matches < 600 and shows rank 5.
                    Case Is < 50
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_1.png")
                        Me.img_Performance.ToolTip = "Rank 1 of 10"
                    Case Is < 100
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_2.png")
                        Me.img_Performance.ToolTip = "Rank 2 of 10"
                    Case Is < 200
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_3.png")
                        Me.img_Performance.ToolTip = "Rank 3 of 10"
                    Case Is < 400
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_4.png")
                        Me.img_Performance.ToolTip = "Rank 4 of 10"
                    Case Is < 600
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_5.png")
                        Me.img_Performance.ToolTip = "Rank 5 of 10"
                    ' From rank 6 to rank 9 each upper bound is double the one before: 1200, 2400,
                    ' 4800 and 9600.
                    Case Is < 1200
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_6.png")
                        Me.img_Performance.ToolTip = "Rank 6 of 10"
                    Case Is < 2400
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_7.png")
                        Me.img_Performance.ToolTip = "Rank 7 of 10"
                    Case Is < 4800
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_8.png")
                        Me.img_Performance.ToolTip = "Rank 8 of 10"
                    Case Is < 9600
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_9.png")
                        Me.img_Performance.ToolTip = "Rank 9 of 10"
                    ' A rate of 18800 or more matches no case, so the image keeps the Index_10 URL
                    ' set when the menu was built and gets no tooltip.
                    Case Is < 18800
                        ' A rate of 18000 lands here. It gets the same Index_10 image it already
                        ' had, plus the "Rank 10 of 10" tooltip.
                        Me.img_Performance.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.Index_10.png")
                        Me.img_Performance.ToolTip = "Rank 10 of 10"
                End Select

                host = Nothing
                ' The host is shown upper-cased, and the report builders receive it the same way.
                host = Me.Context.Request.Url.Host.ToUpper()
                Me.lbl_HKB_Landing_DomainName.Text = host

                ' ToString() adds no group separator, so 4800 shows as "4800", while the daily
                ' counts below are grouped.
                Me.lbl_Statisitcs_Field.Text = landingsPerMonth.ToString()
                ' The month abbreviation here and the group separator in "{0:#,###}" follow the
                ' thread's current culture, not ci.
                Me.lbl_FileDate_Field.Text = startDate.ToString("MMM dd, yyyy")

                ' One dashboard object serves all six daily counts.
                dashboard = New HKB_Dashboard_Class()

                directLandings = 0
                ' The zero assigned above is overwritten at once; the shown value depends only on
                ' this call's result.
                directLandings = dashboard.get_Todays_DirectURL_Search_Count()
                ' The custom format "#,###" writes zero as an empty string, so a count of zero or
                ' below is shown as a literal "0" instead. Under a culture with comma grouping,
                ' 1234 formats as "1,234".
                If directLandings > 0 Then
                    Me.lbl_WL_Direct_Landings_Field.Text = String.Format("{0:#,###}", directLandings)
                Else
                    Me.lbl_WL_Direct_Landings_Field.Text = "0"
                End If

                organicLandings = 0
                ' Organic count, shown under the same rule as the direct count: zero or below
                ' shows "0".
                organicLandings = dashboard.get_Todays_Organic_Search_Count()
                If organicLandings > 0 Then
                    Me.lbl_WL_Organic_Landings_Field.Text = String.Format("{0:#,###}", organicLandings)
                Else
                    Me.lbl_WL_Organic_Landings_Field.Text = "0"
                End If

                payPerClicks = 0
                ' Pay per click count, under the same formatting rule.
                payPerClicks = dashboard.get_Todays_PayPerClick_Count()
                If payPerClicks > 0 Then
                    Me.lbl_WL_PayPerClicks_Field.Text = String.Format("{0:#,###}", payPerClicks)
                Else
                    Me.lbl_WL_PayPerClicks_Field.Text = "0"
                End If

                backlinks = 0
                ' Backlink count, under the same formatting rule.
                backlinks = dashboard.get_Todays_Backlinks_Count()
                If backlinks > 0 Then
                    Me.lbl_WL_BackLinks_Field.Text = String.Format("{0:#,###}", backlinks)
                Else
                    Me.lbl_WL_BackLinks_Field.Text = "0"
                End If

                crawlerVisits = 0
                ' Crawler visit count, for the crawler row.
                crawlerVisits = dashboard.get_Todays_Crawler_Visits_Count()
                If crawlerVisits > 0 Then
                    Me.lbl_CV_Crawler_Visits_Field.Text = String.Format("{0:#,###}", crawlerVisits)
                Else
                    Me.lbl_CV_Crawler_Visits_Field.Text = "0"
                End If

                crawlerPages = 0
                ' Crawled page count. VB matches member names without regard to case, so the
                ' capital G calls the declared member whatever its casing.
                crawlerPages = dashboard.Get_Todays_Crawler_Page_Count()
                If crawlerPages > 0 Then
                    Me.lbl_CV_Crawler_Pages_Field.Text = String.Format("{0:#,###}", crawlerPages)
                Else
                    Me.lbl_CV_Crawler_Pages_Field.Text = "0"
                End If

                dashboard = Nothing

                charts = New HKB_Dashboard_Charts_Class()
                ' The organic view is the starting graph, which matches the Organic button being
                ' built with its _1 image.
                Me.img_Website_Graph_Image.ImageUrl = charts.create_Todays_Website_Graph_Organic(Me.ID)
                ' The crawler graph URL is produced only here. No click handler regenerates it, so
                ' postbacks keep showing this first-request URL.
                Me.img_Crawlers_Graph_Image.ImageUrl = charts.create_Todays_Crawler_Graph(Me.ID)
                charts = Nothing

            End If

        End Sub

        ''' <summary>
        ''' Renders today's landing records into the landing report panel, or a single message when
        ''' there are none.
        ''' </summary>
        Private Sub generate_Todays_LJR_Report()

            ' Record stripes alternate between these two colours by record index.
            Dim oddRowColor, evenRowColor As String
            Dim reportResult As Integer
            Dim report As HKB_Dashboard_Report_Landings_1Day
            Dim recordCount As Integer
            Dim host As String

            ' The upper-cased host is passed to the report query.
            host = HttpContext.Current.Request.Url.Host.ToUpper()

            evenRowColor = "rgb(44,44,44)"
            ' Odd records get black, even records the dark grey rgb(44,44,44).
            oddRowColor = "rgb(0,0,0)"

            ' The report object is used twice: once for the count and once to fill the records.
            report = New HKB_Dashboard_Report_Landings_1Day()
            ' The count comes from a separate call made before the records are filled, and that
            ' count alone decides how many entries are rendered.
            recordCount = report.get_Report_Website_Landings_Count()

            ' VB sizes an array by its upper bound, so this holds recordCount + 1 elements. A
            ' count of 3 allocates indices 0 to 3 while the loop renders 0 to 2, and a count of 0
            ' still allocates one.
            Dim records(recordCount) As structure_Dashboard_Landings_1Day
            ' The rendering loop relies on this call having written elements 0 to recordCount - 1
            ' of records. The count and the upper-cased host go along with the array.
            reportResult = report.create_Report_Website_Landings(records, recordCount, host)

            ' Cleared first so the panel holds only what this build adds.
            Me.panel_DB_C_LJR_Container.Controls.Clear()

            ' Only an exact zero takes the message branch. A negative count makes the Dim above
            ' allocate an empty array, and the For loop below then runs no iterations.
            If recordCount = 0 Then

                ' An empty report shrinks the panel from 360px to 46px so it fits the single
                ' message line.
                Me.panel_DB_C_LJR_Container.Style.Remove(HtmlTextWriterStyle.Height)
                Me.panel_DB_C_LJR_Container.Style.Add(HtmlTextWriterStyle.Height, "46px")

                ' The message table is 765px wide, the same as the record tables, so the message
                ' lines up with them.
                Dim aTable As New Table
                With aTable
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "765px")
                    .Attributes.Add("border", "0")
                End With
                Me.panel_DB_C_LJR_Container.Controls.Add(aTable)

                Dim aRow As New TableRow
                aTable.Controls.Add(aRow)

                ' 46px matches the shrunken panel height set above, so the message fills the
                ' panel.
                Dim aCell As New TableCell
                With aCell
                    .Style.Add(HtmlTextWriterStyle.Height, "46px")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px")
                    .VerticalAlign = VerticalAlign.Middle
                End With
                aRow.Controls.Add(aCell)

                Dim lbl_Message As New Label
                With lbl_Message
                    ' Each report gives its message label a different ID (LJR, PPC, BL), so all
                    ' three can be on the page together.
                    .ID = Me.ID & "_lbl_LJR_LandingPage_Message_Field"
                    .CssClass = Me.CssStyle_LabelText
                    .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "There are no landing records for today"
                End With
                aCell.Controls.Add(lbl_Message)

            Else

                Dim r As Integer
                ' Each record gets its own table of three rows. The first holds the landing page
                ' and weekday, the second the date, keywords and source address, and the third the
                ' referrer and search engine.
                For r = 0 To recordCount - 1

                    ' One table per record, 765px wide inside the 800px panel.
                    Dim aTable As New Table
                    With aTable
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "765px")
                        .Attributes.Add("border", "0")
                    End With
                    Me.panel_DB_C_LJR_Container.Controls.Add(aTable)

                    ' --- landing page row
                    Dim aRow1 As New TableRow
                    ' First row: the landing page link, spanning two columns, and the weekday on
                    ' the right.
                    aTable.Controls.Add(aRow1)

                    ' ColumnSpan 2 stretches the link cell over the date and keyword cells of the
                    ' second row.
                    Dim aCell1 As New TableCell
                    With aCell1
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        ' Stripes are by record, not by table row: every cell of record 0 takes
                        ' the even colour, and every cell of record 1 the odd one.
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell1)

                    Dim hl_LandingPage As New HyperLink
                    ' The link style comes from CssStyle_PageLinks with the regular text colour,
                    ' bold and underlined.
                    With hl_LandingPage
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        ' ToolTip goes out as a title attribute, which is encoded as it is
                        ' written, so it takes the raw value. Label and HyperLink Text are written
                        ' as is, hence the HtmlEncode calls throughout these reports.
                        .ToolTip = "Click to goto " & records(r).m_LandingPage
                        .Text = HttpUtility.HtmlEncode(records(r).m_LandingPage)
                        ' A value that get_LinkUrl rejects becomes an empty NavigateUrl, so the
                        ' page name still shows but the link has no target.
                        .NavigateUrl = get_LinkUrl(records(r).m_LandingPage)
                        ' Browsers match "_Blank" to the "_blank" keyword without regard to case,
                        ' so each link opens in a new window or tab.
                        .Target = "_Blank"
                    End With
                    aCell1.Controls.Add(hl_LandingPage)

                    ' Right cell of the first row, holding the weekday.
                    Dim aCell2 As New TableCell
                    With aCell2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell2)

                    Dim lbl_DayOfWeek As New Label
                    With lbl_DayOfWeek
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' The weekday comes from the clock at build time and is the same for every
                        ' row; it is not read from the record.
                        .Text = DateTime.Now.DayOfWeek.ToString()
                    End With
                    aCell2.Controls.Add(lbl_DayOfWeek)

                    ' --- date, keywords and source address row
                    Dim aRow2 As New TableRow
                    ' Second row: three cells at 25%, 55% and 20% for date, keywords and source
                    ' address.
                    aTable.Controls.Add(aRow2)

                    Dim aCell3 As New TableCell
                    With aCell3
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell3)

                    ' The date and the time come from two separate record fields, joined with " |
                    ' ".
                    Dim lbl_DateLanded As New Label
                    With lbl_DateLanded
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Both parts use the thread's current culture for their short formats.
                        .Text = records(r).m_DateLanded.ToShortDateString() & " | " & records(r).m_TimeLanded.ToShortTimeString()
                    End With
                    aCell3.Controls.Add(lbl_DateLanded)

                    Dim aCell4 As New TableCell
                    With aCell4
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "55%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell4)

                    ' The keyword text is HTML-encoded and then bracketed; an empty or Nothing
                    ' keyword shows as "[]".
                    Dim lbl_Keyword As New Label
                    With lbl_Keyword
                        .CssClass = Me.CssStyle_Text
                        ' Keywords use a fixed wheat colour to set them apart from the regular
                        ' text colour.
                        .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = "[" & HttpUtility.HtmlEncode(records(r).m_Keyword) & "]"
                        .ToolTip = "query keywords used for this landing"
                    End With
                    aCell4.Controls.Add(lbl_Keyword)

                    Dim aCell5 As New TableCell
                    With aCell5
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell5)

                    ' The source address is drawn in the value colour and links to an external
                    ' lookup page.
                    Dim hl_SourceIPAddress As New HyperLink
                    With hl_SourceIPAddress
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        .Text = HttpUtility.HtmlEncode(records(r).m_SourceIPAddress)
                        ' UrlEncode keeps the whole address inside the ip query parameter even if
                        ' it contains "&" or "#".
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(records(r).m_SourceIPAddress)
                        ' The lookup opens in a new window.
                        .Target = "_Blank"
                    End With
                    aCell5.Controls.Add(hl_SourceIPAddress)

                    ' --- raw referrer and search engine row
                    Dim aRow3 As New TableRow
                    ' Third row: the filtered referrer and the search engine.
                    aTable.Controls.Add(aRow3)

                    Dim aCell6 As New TableCell
                    With aCell6
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Top
                        ' The 1px bottom border on both third-row cells is the line that ends each
                        ' record.
                        .Style.Add("border-bottom", "solid 1px #333333")
                        ' paid clicks are highlighted
                        If records(r).m_RawData.m_RawData_Filtered.ToLower().Contains("adurl") Or records(r).m_RawData.m_RawData_Filtered.ToLower().Contains("aclk") Then
                            ' The filtered referrer is lower-cased before the test, so "ADURL" and
                            ' "aclk" both match. This colour replaces the stripe for the record's
                            ' referrer cell.
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")
                        ElseIf r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow3.Controls.Add(aCell6)

                    ' Mini text class for the long referrer string. The filtered form is shown,
                    ' encoded.
                    Dim lbl_RawData As New Label
                    With lbl_RawData
                        .CssClass = Me.CssStyle_MiniText
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = HttpUtility.HtmlEncode(records(r).m_RawData.m_RawData_Filtered)
                    End With
                    aCell6.Controls.Add(lbl_RawData)

                    ' Right cell of the third row, holding the search engine link.
                    Dim aCell7 As New TableCell
                    With aCell7
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Top
                        .Style.Add("border-bottom", "solid 1px #333333")
                        ' Same test as the referrer cell, so both cells of the row share the
                        ' highlight.
                        If records(r).m_RawData.m_RawData_Filtered.ToLower().Contains("adurl") Or records(r).m_RawData.m_RawData_Filtered.ToLower().Contains("aclk") Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")
                        ElseIf r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow3.Controls.Add(aCell7)

                    ' The ToolTip takes the raw engine name, while the Text is encoded.
                    Dim hl_SearchEngine As New HyperLink
                    With hl_SearchEngine
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .ToolTip = records(r).m_SearchEngine
                        .Text = HttpUtility.HtmlEncode(records(r).m_SearchEngine)
                        .NavigateUrl = "http://www." & records(r).m_SearchEngine
                        .Target = "_Blank"
                    End With
                    aCell7.Controls.Add(hl_SearchEngine)

                Next

            End If

        End Sub

        ''' <summary>
        ''' Renders today's paid click records into the paid report panel, or a single message when
        ''' there are none.
        ''' </summary>
        Private Sub generate_Todays_PPC_Report()

            ' Same stripe colours as the landing report, though the referrer row below does not
            ' use them.
            Dim oddRowColor, evenRowColor As String
            Dim reportResult, recordCount As Integer
            Dim host As String
            Dim report As HKB_Dashboard_Report_PayPerClick_1Day

            ' The upper-cased host is used for the paid click query.
            host = HttpContext.Current.Request.Url.Host.ToUpper()

            evenRowColor = "rgb(44,44,44)"
            oddRowColor = "rgb(0,0,0)"

            report = New HKB_Dashboard_Report_PayPerClick_1Day()
            ' As in the landing report, the count call comes before the fill call and bounds the
            ' rendering loop.
            recordCount = report.get_Report_Website_PayPerClicks_Count()

            ' As in the landing report, this array has recordCount + 1 elements and only the first
            ' recordCount are rendered.
            Dim records(recordCount) As structure_Dashboard_PayPerClicks_1Day
            ' Fills records for this host, up to the count from the call above.
            reportResult = report.create_Report_Website_PayPerClicks(records, recordCount, host)

            ' Cleared before building, so only this build's tables remain in the panel.
            Me.panel_DB_C_PPC_Container.Controls.Clear()

            ' No paid records: shrink the panel to 46px and show the paid-specific message.
            If recordCount = 0 Then

                Me.panel_DB_C_PPC_Container.Style.Remove(HtmlTextWriterStyle.Height)
                Me.panel_DB_C_PPC_Container.Style.Add(HtmlTextWriterStyle.Height, "46px")

                Dim aTable As New Table
                With aTable
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "765px")
                    .Attributes.Add("border", "0")
                End With
                Me.panel_DB_C_PPC_Container.Controls.Add(aTable)

                Dim aRow As New TableRow
                aTable.Controls.Add(aRow)

                Dim aCell As New TableCell
                With aCell
                    .Style.Add(HtmlTextWriterStyle.Height, "46px")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px")
                    .VerticalAlign = VerticalAlign.Middle
                End With
                aRow.Controls.Add(aCell)

                Dim lbl_Message As New Label
                With lbl_Message
                    ' A message ID distinct from the other two reports.
                    .ID = Me.ID & "_lbl_PPC_LandingPage_Message_Field"
                    .CssClass = Me.CssStyle_LabelText
                    .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "There are no paid marketing records for today"
                End With
                aCell.Controls.Add(lbl_Message)

            Else

                Dim r As Integer
                ' One three-row table per paid record, laid out like the landing report.
                For r = 0 To recordCount - 1

                    Dim aTable As New Table
                    With aTable
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "765px")
                        .Attributes.Add("border", "0")
                    End With
                    Me.panel_DB_C_PPC_Container.Controls.Add(aTable)

                    ' --- landing page row
                    Dim aRow1 As New TableRow
                    aTable.Controls.Add(aRow1)

                    ' The striped title cell spans two columns, as in the landing report.
                    Dim aCell1 As New TableCell
                    With aCell1
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell1)

                    Dim hl_LandingPage As New HyperLink
                    With hl_LandingPage
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        ' Paid records use field names without the m_ prefix, such as LandingPage
                        ' instead of m_LandingPage.
                        .ToolTip = "Click to goto " & records(r).LandingPage
                        .Text = HttpUtility.HtmlEncode(records(r).LandingPage)
                        ' get_LinkUrl screens the landing page before it becomes the link target;
                        ' a refused value leaves the link without a target.
                        .NavigateUrl = get_LinkUrl(records(r).LandingPage)
                        .Target = "_Blank"
                    End With
                    aCell1.Controls.Add(hl_LandingPage)

                    Dim aCell2 As New TableCell
                    With aCell2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell2)

                    Dim lbl_DayOfWeek As New Label
                    With lbl_DayOfWeek
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' The weekday comes from the clock at build time, as in the landing
                        ' report.
                        .Text = DateTime.Now.DayOfWeek.ToString()
                    End With
                    aCell2.Controls.Add(lbl_DayOfWeek)

                    ' --- date, keywords and source address row
                    Dim aRow2 As New TableRow
                    aTable.Controls.Add(aRow2)

                    Dim aCell3 As New TableCell
                    With aCell3
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell3)

                    Dim lbl_DateLanded As New Label
                    With lbl_DateLanded
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Same "date | time" format as the landing report, from DateLanded and
                        ' TimeLanded.
                        .Text = records(r).DateLanded.ToShortDateString() & " | " & records(r).TimeLanded.ToShortTimeString()
                    End With
                    aCell3.Controls.Add(lbl_DateLanded)

                    Dim aCell4 As New TableCell
                    With aCell4
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "55%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell4)

                    Dim lbl_Keyword As New Label
                    With lbl_Keyword
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' The keywords come from the Referrer structure's keywords field, not from
                        ' a field of the record itself.
                        .Text = "[" & HttpUtility.HtmlEncode(records(r).Referrer.keywords) & "]"
                        .ToolTip = "query keywords used for this landing"
                    End With
                    aCell4.Controls.Add(lbl_Keyword)

                    Dim aCell5 As New TableCell
                    With aCell5
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell5)

                    Dim hl_SourceIPAddress As New HyperLink
                    With hl_SourceIPAddress
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        .Text = HttpUtility.HtmlEncode(records(r).SourceIPAddress)
                        ' The address is URL-encoded into the lookup query, as in the landing
                        ' report.
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(records(r).SourceIPAddress)
                        .Target = "_Blank"
                    End With
                    aCell5.Controls.Add(hl_SourceIPAddress)

                    ' --- referrer and search engine row
                    Dim aRow3 As New TableRow
                    aTable.Controls.Add(aRow3)

                    Dim aCell6 As New TableCell
                    With aCell6
                        .ColumnSpan = 2
                        ' The referrer row is 26px, 4px taller than in the landing report, and its
                        ' cells are middle-aligned.
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .Style.Add("border-bottom", "solid 1px #333333")
                        ' Every referrer row in this report takes the paid highlight colour; the
                        ' record stripe is not applied to this row.
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")
                        .VerticalAlign = VerticalAlign.Middle
                    End With
                    aRow3.Controls.Add(aCell6)

                    ' Only referrers whose engine is this host get a link, built from raw_Referrer
                    ' through get_LinkUrl. The others show ecl_Refferer as plain text. The engine
                    ' name is compared case-insensitively.
                    If records(r).SearchEngine.ToLower() = "googleads.g.doubleclick.net" Then
                        ' For matching records the filtered referrer is the visible text, and the
                        ' raw referrer, screened by get_LinkUrl, is the target.
                        Dim hl_Referrer As New HyperLink
                        With hl_Referrer
                            .CssClass = Me.CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            .Text = HttpUtility.HtmlEncode(records(r).Referrer.filtered)
                            .NavigateUrl = get_LinkUrl(records(r).Referrer.raw_Referrer)
                            .Target = "_blank"
                            .ToolTip = "Click to investigate " & records(r).Referrer.filtered
                        End With
                        aCell6.Controls.Add(hl_Referrer)
                    Else
                        ' The other records get a label showing ecl_Refferer, encoded, in the mini
                        ' text class.
                        Dim lbl_Referrer As New Label
                        With lbl_Referrer
                            .CssClass = Me.CssStyle_MiniText
                            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            .Text = HttpUtility.HtmlEncode(records(r).Referrer.ecl_Refferer)
                        End With
                        aCell6.Controls.Add(lbl_Referrer)
                    End If

                    ' The search engine cell also takes the highlight and the 1px bottom border
                    ' that ends the record.
                    Dim aCell7 As New TableCell
                    With aCell7
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .Style.Add("border-bottom", "solid 1px #333333")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")
                        .VerticalAlign = VerticalAlign.Middle
                    End With
                    aRow3.Controls.Add(aCell7)

                    Dim hl_SearchEngine As New HyperLink
                    With hl_SearchEngine
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .ToolTip = records(r).SearchEngine
                        .Text = HttpUtility.HtmlEncode(records(r).SearchEngine)
                        .NavigateUrl = "http://www." & records(r).SearchEngine
                        .Target = "_Blank"
                    End With
                    aCell7.Controls.Add(hl_SearchEngine)

                Next

            End If

        End Sub

        ''' <summary>
        ''' Renders today's backlink records into the backlink report panel, or a single message
        ''' when there are none.
        ''' </summary>
        Private Sub generate_Todays_BL_Report()

            ' The backlink report keeps the stripe on all three rows, including the referrer row.
            Dim oddRowColor, evenRowColor As String
            Dim report As HKB_Dashboard_Report_Backlinks_1Day
            Dim reportResult, recordCount As Integer
            Dim host As String

            ' The upper-cased host is used for the backlink query.
            host = HttpContext.Current.Request.Url.Host.ToUpper()

            evenRowColor = "rgb(44,44,44)"
            oddRowColor = "rgb(0,0,0)"

            report = New HKB_Dashboard_Report_Backlinks_1Day()
            ' Count first, then fill, as in the other two reports.
            recordCount = report.get_Report_Website_Backlinks_Count()

            ' Same sizing as the other reports: recordCount + 1 elements are allocated and
            ' recordCount are rendered.
            Dim records(recordCount) As structure_Dashboard_Backlinks_1Day
            ' Fills records for this host, up to the count just fetched.
            reportResult = report.create_Report_Website_Backlinks(records, recordCount, host)

            ' Cleared before building, so only this build's tables remain.
            Me.panel_DB_C_BL_Container.Controls.Clear()

            ' No backlinks: a 46px panel and the backlink message.
            If recordCount = 0 Then

                Me.panel_DB_C_BL_Container.Style.Remove(HtmlTextWriterStyle.Height)
                Me.panel_DB_C_BL_Container.Style.Add(HtmlTextWriterStyle.Height, "46px")

                Dim aTable As New Table
                With aTable
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "765px")
                    .Attributes.Add("border", "0")
                End With
                Me.panel_DB_C_BL_Container.Controls.Add(aTable)

                Dim aRow As New TableRow
                aTable.Controls.Add(aRow)

                Dim aCell As New TableCell
                With aCell
                    .Style.Add(HtmlTextWriterStyle.Height, "46px")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "40px")
                    .VerticalAlign = VerticalAlign.Middle
                End With
                aRow.Controls.Add(aCell)

                Dim lbl_Message As New Label
                With lbl_Message
                    ' A message ID distinct from the other two reports.
                    .ID = Me.ID & "_lbl_BL_LandingPage_Message_Field"
                    .CssClass = Me.CssStyle_LabelText
                    .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "There are no backlink records for today"
                End With
                aCell.Controls.Add(lbl_Message)

            Else

                Dim r As Integer
                ' One three-row table per backlink record.
                For r = 0 To recordCount - 1

                    Dim aTable As New Table
                    With aTable
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "765px")
                        .Attributes.Add("border", "0")
                    End With
                    Me.panel_DB_C_BL_Container.Controls.Add(aTable)

                    ' --- landing page row
                    Dim aRow1 As New TableRow
                    aTable.Controls.Add(aRow1)

                    Dim aCell1 As New TableCell
                    With aCell1
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell1)

                    Dim hl_LandingPage As New HyperLink
                    With hl_LandingPage
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Click to goto " & records(r).LandingPage
                        .Text = HttpUtility.HtmlEncode(records(r).LandingPage)
                        ' The landing page is screened by get_LinkUrl before it becomes the link
                        ' target.
                        .NavigateUrl = get_LinkUrl(records(r).LandingPage)
                        .Target = "_Blank"
                    End With
                    aCell1.Controls.Add(hl_LandingPage)

                    Dim aCell2 As New TableCell
                    With aCell2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Middle
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow1.Controls.Add(aCell2)

                    Dim lbl_DayOfWeek As New Label
                    With lbl_DayOfWeek
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = DateTime.Now.DayOfWeek.ToString()
                    End With
                    aCell2.Controls.Add(lbl_DayOfWeek)

                    ' --- date, origin website and source address row
                    Dim aRow2 As New TableRow
                    aTable.Controls.Add(aRow2)

                    ' The second row is again split 25%, 55% and 20%: date, origin website and
                    ' source address.
                    Dim aCell3 As New TableCell
                    With aCell3
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell3)

                    Dim lbl_DateLanded As New Label
                    With lbl_DateLanded
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = records(r).DateLanded.ToShortDateString() & " | " & records(r).TimeLanded.ToShortTimeString()
                    End With
                    aCell3.Controls.Add(lbl_DateLanded)

                    Dim aCell4 As New TableCell
                    With aCell4
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "55%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell4)

                    ' The middle cell shows the backlink's origin website, bracketed like the
                    ' keywords in the other reports.
                    Dim lbl_BackLink_Website As New Label
                    With lbl_BackLink_Website
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = "[" & HttpUtility.HtmlEncode(records(r).BackLink_Website) & "]"
                        .ToolTip = "Website origin used for this landing"
                    End With
                    aCell4.Controls.Add(lbl_BackLink_Website)

                    Dim aCell5 As New TableCell
                    With aCell5
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")
                        .VerticalAlign = VerticalAlign.Top
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow2.Controls.Add(aCell5)

                    Dim hl_SourceIPAddress As New HyperLink
                    With hl_SourceIPAddress
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        ' VB resolves identifiers without regard to case, so SourceIPADdress
                        ' reaches the structure's member however the structure spells its casing.
                        .Text = HttpUtility.HtmlEncode(records(r).SourceIPADdress)
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(records(r).SourceIPADdress)
                        .Target = "_Blank"
                    End With
                    aCell5.Controls.Add(hl_SourceIPAddress)

                    ' --- backlink referrer row
                    Dim aRow3 As New TableRow
                    aTable.Controls.Add(aRow3)

                    Dim aCell6 As New TableCell
                    With aCell6
                        ' Spans three columns, the width of the date, origin and address row
                        ' above, so the referrer takes the full table width.
                        .ColumnSpan = 3
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .VerticalAlign = VerticalAlign.Top
                        .Style.Add("border-bottom", "solid 1px #333333")
                        If r Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, evenRowColor)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, oddRowColor)
                        End If
                    End With
                    aRow3.Controls.Add(aCell6)

                    ' The ToolTip includes the raw referrer, while the visible text is the
                    ' ecl_Refferer form.
                    Dim hl_Referrer As New HyperLink
                    With hl_Referrer
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .ToolTip = "Click to investigate the backlink referer page " & records(r).Referrer.raw_Referrer
                        .Text = HttpUtility.HtmlEncode(records(r).Referrer.ecl_Refferer)
                        ' The link target is raw_Referrer passed through get_LinkUrl, while the
                        ' visible text is ecl_Refferer.
                        .NavigateUrl = get_LinkUrl(records(r).Referrer.raw_Referrer)
                        .Target = "_Blank"
                    End With
                    aCell6.Controls.Add(hl_Referrer)

                Next

            End If

        End Sub

        ''' <summary>
        ''' Screens a link target before it is put into NavigateUrl. Null or empty input gives
        ''' String.Empty. So does an absolute URI whose scheme is not http or https, and so does a
        ''' relative value with a colon before its first "/", "?" or "#". Anything else comes back
        ''' exactly as passed in, untrimmed.
        ''' </summary>
        Private Shared Function get_LinkUrl(ByVal url As String) As String

            ' Nothing and "" stop here, before Trim, which cannot be called on Nothing.
            If String.IsNullOrEmpty(url) Then
                Return String.Empty
            End If

            ' The trimmed copy is used only by the tests below; accepted values are returned
            ' untrimmed.
            Dim trimmed As String = url.Trim()
            ' Filled by TryCreate when the text parses as an absolute URI.
            Dim parsed As Uri = Nothing

            ' The scheme test runs on the trimmed text, so leading or trailing spaces do not hide
            ' a scheme, but an accepted value is returned in its original form.
            If Uri.TryCreate(trimmed, UriKind.Absolute, parsed) Then
                ' An absolute "mailto:" or "javascript:" value parses here and is refused, since
                ' only the two web schemes pass.
                If parsed.Scheme = Uri.UriSchemeHttp OrElse parsed.Scheme = Uri.UriSchemeHttps Then
                    Return url
                End If
                Return String.Empty
            End If

            ' relative links may not carry a scheme before the path, query or fragment
            Dim pathEnd As Integer = trimmed.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
            ' For "page.aspx?x=a:b" the head is "page.aspx", which passes. For "foo:bar/baz" it is
            ' "foo:bar", which is rejected. With no "/", "?" or "#" in the value, the whole value
            ' is the head.
            Dim head As String = If(pathEnd < 0, trimmed, trimmed.Substring(0, pathEnd))
            ' A colon in the head can be taken as a scheme separator, so such values are refused
            ' even when Uri did not parse them as absolute.
            If head.Contains(":") Then
                ' A refused relative value gives String.Empty, the same result as a refused
                ' scheme.
                Return String.Empty
            End If

            ' Whitespace-only input also reaches this line: it trims to an empty head and is
            ' returned unchanged.
            Return url

        End Function

        ''' <summary>
        ''' Redraws the landings graph with organic data and marks the Organic button as the
        ''' selected one. The IsPostBack test always passes here, since Click is raised only on a
        ''' postback.
        ''' </summary>
        Protected Sub ib_Website_Graph_View_Organic_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)

            If Me.Page.IsPostBack Then
                Dim clientScriptManager As ClientScriptManager
                ' A new chart object for each click. Me.ID is passed, as OnLoad does for the
                ' starting graph.
                Dim charts As New HKB_Dashboard_Charts_Class()
                ' The new URL is set after view state tracking began, so it is saved with the page
                ' and later postbacks keep showing this view.
                Me.img_Website_Graph_Image.ImageUrl = charts.create_Todays_Website_Graph_Organic(Me.ID)
                charts = Nothing

                ' The script manager and type are fetched only to build the three button image
                ' URLs below.
                clientScriptManager = Me.Page.ClientScript
                Dim tagResourceClass As System.Type = Me.GetType()

                ' Exactly one of the three view buttons carries its _1 image; the other two are
                ' reset to _0 on every click.
                Me.ib_Website_Graph_View_Organic.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Organic_1.png")
                Me.ib_Website_Graph_View_PayPerClick.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_PayPerClick_0.png")
                Me.ib_Website_Graph_View_Backlinks.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Backlinks_0.png")
            End If

        End Sub

        ''' <summary>
        ''' Redraws the landings graph with pay per click data and marks that button as selected.
        ''' </summary>
        Protected Sub ib_Website_Graph_View_PayPerClick_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)

            ' Same IsPostBack guard as the Organic handler.
            If Me.Page.IsPostBack Then
                Dim clientScriptManager As ClientScriptManager
                Dim charts As New HKB_Dashboard_Charts_Class()
                ' The pay per click graph replaces whichever view was showing.
                Me.img_Website_Graph_Image.ImageUrl = charts.create_Todays_Website_Graph_PayPerClick(Me.ID)
                charts = Nothing

                clientScriptManager = Me.Page.ClientScript
                Dim tagResourceClass As System.Type = Me.GetType()

                ' Organic goes back to _0 and PayPerClick takes _1, keeping exactly one button
                ' marked.
                Me.ib_Website_Graph_View_Organic.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Organic_0.png")
                Me.ib_Website_Graph_View_PayPerClick.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_PayPerClick_1.png")
                Me.ib_Website_Graph_View_Backlinks.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Backlinks_0.png")
            End If

        End Sub

        ''' <summary>
        ''' Redraws the landings graph with backlink data and marks that button as selected.
        ''' </summary>
        Protected Sub ib_Website_Graph_View_Backlinks_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)

            ' Same IsPostBack guard as the other two handlers.
            If Me.Page.IsPostBack Then
                Dim clientScriptManager As ClientScriptManager
                Dim charts As New HKB_Dashboard_Charts_Class()
                ' The backlink graph replaces whichever view was showing.
                Me.img_Website_Graph_Image.ImageUrl = charts.create_Todays_Website_Graph_Backlinks(Me.ID)
                charts = Nothing

                clientScriptManager = Me.Page.ClientScript
                Dim tagResourceClass As System.Type = Me.GetType()

                Me.ib_Website_Graph_View_Organic.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Organic_0.png")
                Me.ib_Website_Graph_View_PayPerClick.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_PayPerClick_0.png")
                ' Backlinks takes _1 while the other two go back to _0.
                Me.ib_Website_Graph_View_Backlinks.ImageUrl = clientScriptManager.GetWebResourceUrl(tagResourceClass, "HKB_Project.ib_DB_LandingsGraph_Backlinks_1.png")
            End If

        End Sub

        ''' <summary>
        ''' Read by OnInit and RenderDesignMode to choose the resource set and culture.
        ''' </summary>
        <Bindable(True), Category("Program Localization"), Localizable(True), _
        RefreshProperties(RefreshProperties.Repaint), DefaultValue("English")> _
        Public Property Localization() As _Localization
            Get
                ' CType of a missing entry gives 0, which is English.
                Return CType(Me.ViewState("Localization"), _Localization)
            End Get
            Set(ByVal value As _Localization)
                ' Stored as the enum value itself and cast back by the getter.
                Me.ViewState("Localization") = value
            End Set
        End Property

        ''' <summary>
        ''' CSS class name for body text. A missing or Nothing entry reads as an empty string, and
        ''' WebControl writes no class attribute for an empty CssClass.
        ''' </summary>
        <Bindable(True), Category("Page Appearance"), Localizable(True), _
        Description("CssStyle for regular text"), DefaultValue("")> _
        Public Property CssStyle_Text() As String
            Get
                ' Setting the property to Nothing brings back the default, since the getter treats
                ' a missing value and Nothing alike.
                Dim stored As String = CStr(Me.ViewState("CssStyle_Text"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("CssStyle_Text") = value
            End Set
        End Property

        ''' <summary>
        ''' CSS class used for the referrer text in the report rows.
        ''' </summary>
        <Bindable(True), Localizable(True), Description("CssStyle for small text"), _
        DefaultValue(""), Category("Page Appearance")> _
        Public Property CssStyle_MiniText() As String
            Get
                Dim stored As String = CStr(Me.ViewState("CssStyle_MiniText"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("CssStyle_MiniText") = value
            End Set
        End Property

        ''' <summary>
        ''' CSS class for emphasised text: report titles, captions, the domain name and the
        ''' no-records messages.
        ''' </summary>
        <Localizable(True), Bindable(True), Description("CssStyle for labels with emphasis"), _
        DefaultValue(""), Category("Page Appearance")> _
        Public Property CssStyle_LabelText() As String
            Get
                Dim stored As String = CStr(Me.ViewState("CssStyle_LabelText"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("CssStyle_LabelText") = value
            End Set
        End Property

        ''' <summary>
        ''' A raw CSS colour string passed straight to Style.Add, so forms such as #FFFFFF and
        ''' rgb(255,255,255) both work.
        ''' </summary>
        <Description("Font color for regular text"), Localizable(True), Bindable(True), _
        DefaultValue(""), Category("Page Appearance")> _
        Public Property Text_FontColor() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Text_FontColor"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Text_FontColor") = value
            End Set
        End Property

        ''' <summary>
        ''' Colour for value text: the landing total, the bounce rate cell and label, and the source
        ''' address links in the reports.
        ''' </summary>
        <Localizable(True), Bindable(True), Description("font color for text that contains a value like a number"), _
        DefaultValue(""), Category("Page Appearance")> _
        Public Property TextValue_FontColor() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextValue_FontColor"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextValue_FontColor") = value
            End Set
        End Property

        <Localizable(True), Bindable(True), Category("Page Appearance"), _
        Description("Set the Background Color of the control"), DefaultValue("")> _
        Public Property Background_Color() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Background_Color"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Background_Color") = value
            End Set
        End Property

        ''' <summary>
        ''' CSS class for the report links: landing pages, source addresses, search engines and
        ''' referrers.
        ''' </summary>
        <Bindable(True), Localizable(True), Description("CssStyle for Page Links"), _
        DefaultValue(""), Category("Page Appearance")> _
        Public Property CssStyle_PageLinks() As String
            Get
                Dim stored As String = CStr(Me.ViewState("CssStyle_PageLinks"))
                If stored Is Nothing Then
                    Return String.Empty
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("CssStyle_PageLinks") = value
            End Set
        End Property

        ''' <summary>
        ''' Copied into the progress template during OnInit.
        ''' </summary>
        <RefreshProperties(RefreshProperties.Repaint), DefaultValue(""), _
        Category("Modal Progress Properties"), Bindable(True), Localizable(True)> _
        Public Property Modal_Progress_FontColor() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Modal_Progress_FontColor"))
                ' An unset value falls back to this colour. DefaultValue("") above only tells the
                ' designer what counts as unchanged.
                If stored Is Nothing Then
                    Return "#C0C0C0"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Modal_Progress_FontColor") = value
            End Set
        End Property

        ''' <summary>
        ''' Background colour handed to the progress template in OnInit.
        ''' </summary>
        <DefaultValue(""), Bindable(True), RefreshProperties(RefreshProperties.Repaint), _
        Localizable(True), Category("Modal Progress Properties")> _
        Public Property Modal_Progress_BGColor() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Modal_Progress_BGColor"))
                If stored Is Nothing Then
                    Return "#000000"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Modal_Progress_BGColor") = value
            End Set
        End Property

        ''' <summary>
        ''' Border colour handed to the progress template in OnInit.
        ''' </summary>
        <Category("Modal Progress Properties"), Localizable(True), _
        RefreshProperties(RefreshProperties.Repaint), DefaultValue(""), Bindable(True)> _
        Public Property Modal_Progress_BorderColor() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Modal_Progress_BorderColor"))
                If stored Is Nothing Then
                    Return "#404040"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Modal_Progress_BorderColor") = value
            End Set
        End Property

        ''' <summary>
        ''' Held as a string, not a number, and passed to the template as it is.
        ''' </summary>
        <Category("Modal Progress Properties"), Localizable(True), Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), DefaultValue("")> _
        Public Property Modal_Progress_ZIndex() As String
            Get
                Dim stored As String = CStr(Me.ViewState("Modal_Progress_ZIndex"))
                If stored Is Nothing Then
                    Return "101010"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("Modal_Progress_ZIndex") = value
            End Set
        End Property

        <Bindable(True), RefreshProperties(RefreshProperties.Repaint), DefaultValue(""), _
        Category("Dashboard Form Properties"), Localizable(True)> _
        Public Property TextBox_PaintMode() As Boolean
            Get
                ' A stored Boolean reads back through CStr as "True" or "False", which CBool
                ' parses.
                Dim stored As String = CStr(Me.ViewState("TextBox_PaintMode"))
                If stored Is Nothing Then
                    Return False
                End If
                Return CBool(stored)
            End Get
            Set(ByVal value As Boolean)
                Me.ViewState("TextBox_PaintMode") = value
            End Set
        End Property

        <Localizable(True), RefreshProperties(RefreshProperties.Repaint), Bindable(True), _
        DefaultValue(""), Category("Dashboard Form Properties")> _
        Public Property TextBox_BGColor_Blur() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_BGColor_Blur"))
                If stored Is Nothing Then
                    Return "#D9D7C5"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_BGColor_Blur") = value
            End Set
        End Property

        <Localizable(True), Bindable(True), RefreshProperties(RefreshProperties.Repaint), _
        DefaultValue(""), Category("Dashboard Form Properties")> _
        Public Property TextBox_FontColor_Blur() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_FontColor_Blur"))
                If stored Is Nothing Then
                    Return "rgb(0,0,0)"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_FontColor_Blur") = value
            End Set
        End Property

        <DefaultValue(""), Category("Dashboard Form Properties"), Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), Localizable(True)> _
        Public Property TextBox_BGColor_Focus() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_BGColor_Focus"))
                If stored Is Nothing Then
                    Return "rgb(255,255,255)"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_BGColor_Focus") = value
            End Set
        End Property

        <DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint), _
        Category("Dashboard Form Properties"), Bindable(True)> _
        Public Property TextBox_FontColor_Focus() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_FontColor_Focus"))
                If stored Is Nothing Then
                    Return "rgb(0,0,0)"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_FontColor_Focus") = value
            End Set
        End Property

        <Category("Dashboard Form Properties"), Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), DefaultValue(""), Localizable(True)> _
        Public Property TextBox_BGColor_Error() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_BGColor_Error"))
                If stored Is Nothing Then
                    Return "#FFCCCC"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_BGColor_Error") = value
            End Set
        End Property

        <DefaultValue(""), Category("Dashboard Form Properties"), Localizable(True), _
        Bindable(True), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_FontColor_Error() As String
            Get
                Dim stored As String = CStr(Me.ViewState("TextBox_FontColor_Error"))
                If stored Is Nothing Then
                    Return "#303030"
                End If
                Return stored
            End Get
            Set(ByVal value As String)
                Me.ViewState("TextBox_FontColor_Error") = value
            End Set
        End Property

    End Class

End Namespace
