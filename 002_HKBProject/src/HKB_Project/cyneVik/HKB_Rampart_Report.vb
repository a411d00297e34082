' Builds a server-side web control that draws a dashboard of blocked-crawler statistics: a banner,
' a link menu with summary figures, an attack-time graph image, three switchable report panels and
' a hidden help dialog. OnInit rebuilds the whole control tree on every request and keeps the
' graph image, the report panels, their inner row containers and the three summary labels in
' fields. OnLoad first requires the HKB_Login session value, then on the first load fills those
' fields and builds the blacklist rows. The image buttons start asynchronous postbacks through the
' UpdatePanel, and their handlers choose which report panel is visible and fill its container from
' the HKB_Rampart_Report_* classes. Render writes only the child controls, or a smaller
' design-time tree when there is no HTTP context.
#Region " Imports "
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Control
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.IO
Imports System.Web.UI.HtmlTextWriter
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.HtmlControls
Imports System.Globalization
Imports System.Resources
#End Region

Namespace HKB_Project.cyneVik

    ''' <summary>
    ''' Derives from WebControl but overrides Render, so WebControl's own outer tag is never
    ''' written; Width and BackColor reach the output only where the build methods copy them onto
    ''' inner panels and tables. Almost every child ID is Me.ID plus a fixed suffix, so two
    ''' instances need different IDs. The same IDs must come out on every request so that
    ''' posted-back clicks find their buttons again.
    ''' </summary>
    <ToolboxData("<{0}:HKB_Rampart_Control runat=server></{0}:HKB_Rampart_Control>"), _
    DefaultProperty("Text")> _
    Public Class HKB_Rampart_Report
        Inherits WebControl

#Region "Class Data Members"
        ''' <summary>
        ''' Resource set for the chosen language, assigned in OnInit before the progress template is
        ''' built; it stays Nothing when Localization holds a value outside the enum.
        ''' </summary>
        Private rm As ResourceManager
        ''' <summary>
        ''' Culture paired with rm in the same Select in OnInit: en-US, fr-CA or es-MX.
        ''' </summary>
        Private ci As CultureInfo
        ''' <summary>
        ''' Created in OnInit before any module runs, because the graph and report modules add their
        ''' async triggers to its Triggers collection; the whole dashboard panel lives in its
        ''' ContentTemplateContainer.
        ''' </summary>
        Private updatePanel_HKB_Container As UpdatePanel
        ''' <summary>
        ''' Outer dashboard div. The banner table, the menu, the graph section and the report
        ''' section are appended to it in call order and render stacked in that order. OnInit places
        ''' it inside the UpdatePanel; RenderDesignMode places it directly under this control.
        ''' </summary>
        Private panelContainer As Panel

        'Rampart Graph - Attack Times
        Private td_HKB_Graph_Container_Image_Container As TableCell
        ''' <summary>
        ''' Panel holding the graph table, kept as a field so OnLoad and the graph click handler can
        ''' set its Visible flag after the graph module has built it.
        ''' </summary>
        Private panel_RampartGraph_AttackTime As Panel
        ''' <summary>
        ''' Graph image. Its ImageUrl starts as a fixed app-relative path and is replaced, on the
        ''' first load and on each graph click, by whatever Draw_Rampart_AttackTime_MultiSeries
        ''' returns.
        ''' </summary>
        Private img_RampartGraph_AttackTime_Field As Image

        'Rampart Report Container
        Private td_HKB_Report_Container_Data_Container As TableCell
        ''' <summary>
        ''' The three report panels share one right-hand table cell. OnLoad and the handlers show
        ''' one and hide the other two, and a control with Visible False writes no markup, so only
        ''' the chosen report reaches the browser.
        ''' </summary>
        Private panel_RampartReport_Attack As Panel
        ''' <summary>
        ''' Blacklist panel; it is the report left visible after the first load, and the default
        ''' report the user sees.
        ''' </summary>
        Private panel_RampartReport_Blacklist As Panel
        ''' <summary>
        ''' Seven-day journal panel, hidden on the first load and shown only by its own button's
        ''' handler.
        ''' </summary>
        Private panel_RampartReport_Journel As Panel

        ''' <summary>
        ''' Inner containers that the generate_* methods append rows to. Each sits inside its
        ''' matching report panel, so rows added while the outer panel is hidden do not appear.
        ''' </summary>
        Private panel_RampartReport_Blacklist_Report_Container As Panel
        Private panel_RampartReport_Attack_Report_Container As Panel
        Private panel_RampartReport_Journel_Report_Container As Panel

        'Unified Vars
        Private lbl_HKB_Rampart_DomainName As Label
        ''' <summary>
        ''' Shows the placeholder 15 until OnLoad writes the real, grouped count on the first load.
        ''' </summary>
        Private lbl_HKB_Rampart_AttackCount As Label
        ''' <summary>
        ''' Starts as today's short date and is replaced in OnLoad by the string from
        ''' get_Rampart_LastAttack_Date.
        ''' </summary>
        Private lbl_HKB_Rampart_RecentAttackTime As Label

#End Region
#Region "Localization - Image and Pathing Control"
        ''' <summary>
        ''' The values 0 to 2 are what ViewState stores for Localization; an unset entry converts to
        ''' 0, so English is the effective default.
        ''' </summary>
        Enum _Localization
            English = 0
            Française = 1
            Español = 2
        End Enum
#End Region
#Region " HKB Rampart Control - Design Time Renderer"
        ''' <summary>
        ''' Context is the HTTP context of the request. When it exists the children built in OnInit
        ''' are written directly with no outer tag; otherwise RenderDesignMode first builds a
        ''' reduced tree and then renders it.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

            'CONTEXT IS NULL @ Design Time
            If Me.Context IsNot Nothing Then
                ' RenderContents writes only the Controls collection, so changes to the markup
                ' belong in the build methods, not here.
                Me.RenderContents(writer)
            Else
                Me.RenderDesignMode(writer)
            End If 'Context IsNot Nothing

        End Sub 'Render
        ''' <summary>
        ''' Builds the full tree on every request, postbacks included, because dynamically added
        ''' controls and their Click handlers must exist with the same IDs before ASP.NET can route
        ''' a postback event to them. The order matters: resources first, then the UpdatePanel, then
        ''' the containers and finally the modules, since each later step reads fields or controls
        ''' made by an earlier one.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            'Stop doubleup of Controls
            Me.Controls.Clear()
            ' Script manager used below for embedded-resource URLs and for include registration;
            ' Me.Page is set by the time OnInit runs for a control placed in a page.
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript

            'Load the Local Language Resource
            Dim WebControl_Type As Type = Me.GetType
            ' Localization is read from ViewState. With nothing stored, CType(Nothing,
            ' _Localization) yields 0 and the English branch runs. A stored value outside 0 to 2
            ' matches no Case and leaves rm and ci as Nothing.
            Select Case Me.Localization
                Case _Localization.English
                    ' The base name is an embedded .resources name inside this assembly.
                    ' ResourceManager loads lazily, so a wrong name does not fail here but only
                    ' when a string is first requested, with MissingManifestResourceException.
                    rm = New ResourceManager("HKB_Project.labels_en", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("en-US")
                    Exit Select
                Case _Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("fr-CA")
                    Exit Select
                Case _Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("es-MX")
                    Exit Select
            End Select 'Me.Localization

            'Load needed Resourcer Javascript files
            If (Not page_One.IsClientScriptIncludeRegistered(WebControl_Type, "jquery-1.8.2.min.js")) Then _
                            page_One.RegisterClientScriptInclude("jquery-1.8.2.min.js", page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.jquery-1.8.2.min.js"))
            ' Each include is guarded by its key and points at a resource embedded under the
            ' HKB_Project prefix, whose handler URL GetWebResourceUrl builds. Includes are written
            ' to the page in the order they are registered, so the jQuery core file above is
            ' emitted ahead of these three plugin files.
            If (Not page_One.IsClientScriptIncludeRegistered(WebControl_Type, "jquery.rampart.js")) Then _
                            page_One.RegisterClientScriptInclude("jquery.rampart.js", page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.jquery.rampart.js"))
            If (Not page_One.IsClientScriptIncludeRegistered(WebControl_Type, "jquery.simplemodal.js")) Then _
                            page_One.RegisterClientScriptInclude("jquery.simplemodal.js", page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.jquery.simplemodal.js"))
            If (Not page_One.IsClientScriptIncludeRegistered(WebControl_Type, "jquery.colorswap.js")) Then _
                page_One.RegisterClientScriptInclude("jquery.colorswap.js", page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.jquery.colorswap.js"))

            'Create HKB StyleSheetReference once in the Html within the head tags
            Dim hkb_StyleSheet_Obj As New HtmlLink
            With hkb_StyleSheet_Obj
                .ID = "HKB_Style"
                ' The tilde path is resolved against the application root when HtmlLink renders
                ' its href.
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With 'hkb_StyleSheet_Obj
            ' Page.Header exists only when the page's head element has runat=server; without it
            ' Header is Nothing and this call throws. The link's ID is the fixed HKB_Style, not
            ' prefixed with Me.ID like the other children.
            Me.Page.Header.Controls.Add(hkb_StyleSheet_Obj)

            'Draw the HKB Dynamic Response Component
            Dim hkb_ControlPlugin As New LiteralControl
            ' An HTML comment written as the first child, ahead of the UpdatePanel's markup.
            hkb_ControlPlugin.Text = "<!-- cyneVik_Analytics HKB Rampart Dashboard Control V2013 for ASP.NET -->" & vbCrLf
            Me.Controls.Add(hkb_ControlPlugin)

            'Create the Update Panel for Async PostBacks
            Me.updatePanel_HKB_Container = New UpdatePanel
            With Me.updatePanel_HKB_Container
                ' The ID is Me.ID concatenated directly with the suffix; this one has no
                ' underscore between them, unlike most other children.
                .ID = Me.ID & "updatePanel_HKB_Container"
                ' ChildrenAsTriggers lets controls inside the panel start async postbacks, and
                ' UpdateMode Always refreshes the panel on every async postback. A handler's
                ' changes to visibility, rows or the graph URL therefore reach the browser without
                ' any explicit Update call.
                .ChildrenAsTriggers = True
                .UpdateMode = UpdatePanelUpdateMode.Always
            End With
            Me.Controls.Add(Me.updatePanel_HKB_Container)

            'Create the Update Progress (a.k.a. Daq_Status_SpinWheel)
            Dim updateProgress_Unified As New System.Web.UI.UpdateProgress
            With updateProgress_Unified
                .ID = Me.ID & "_UpdateProgress_Unified"
                ' AssociatedUpdatePanelID ties this progress display to the async postbacks of
                ' this control's own UpdatePanel only.
                .AssociatedUpdatePanelID = updatePanel_HKB_Container.ID
                ' These members are set on the template's own instance before ProgressTemplate is
                ' set. rm is only filled at this point because the localization Select above has
                ' already run.
                Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
                ' The template receives the script manager and this control's Type, the same pair
                ' this class passes to GetWebResourceUrl, plus the four strings read from the
                ' Modal_Progress_* properties, whose getters supply fixed colors and z-index when
                ' unset.
                progressTemplate.cs = page_One
                progressTemplate.rsType = WebControl_Type
                progressTemplate.Modal_Progress_BorderColor = Me.Modal_Progress_BorderColor
                progressTemplate.Modal_Progress_BGColor = Me.Modal_Progress_BGColor
                progressTemplate.Modal_Progress_FontColor = Me.Modal_Progress_FontColor
                progressTemplate.Modal_Progress_ZIndex = Me.Modal_Progress_ZIndex
                progressTemplate.rm = Me.rm
                .ProgressTemplate = progressTemplate
            End With
            Me.Controls.Add(updateProgress_Unified)

            '/////////////////////////////////////////////////////////////
            'Create HKB Dashboard Dynamic Container 800 x 600 model here
            'Panel inside the Dynamic Update Panel
            Me.panelContainer = New Panel
            ' panelContainer is the single parent for everything the modules add, so it lies
            ' inside the async region; the tooltip and the help dialog are added to Me.Controls
            ' instead and sit outside it.
            With Me.panelContainer
                .ID = Me.ID & "_panel_HKB_Container"
                ' Width is a Unit, so ToString gives its CSS form, for example 850px; an unset
                ' Width gives an empty string.
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            'Add the panel inside the UpdatePanel for Async postbacks
            Me.updatePanel_HKB_Container.ContentTemplateContainer.Controls.Add(Me.panelContainer)

            'Create Container Table
            Dim table_HKB_Container As New Table
            ' The layout table also takes BackColor from the control itself, because the
            ' overridden Render writes no outer tag that could carry it.
            With table_HKB_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .BackColor = Me.BackColor
                .Attributes.Add("border", "0")
            End With
            Me.panelContainer.Controls.Add(table_HKB_Container)

            'Create Table Row 1 (50px height | 850 width)
            Dim trow_HKB_Banner As New TableRow
            table_HKB_Container.Controls.Add(trow_HKB_Banner)
            Dim td_HKB_Banner_Data_Container_Empty As New TableCell
            With td_HKB_Banner_Data_Container_Empty
                ' The banner row is 50px tall, the same height as the header image's resource name
                ' states.
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            trow_HKB_Banner.Controls.Add(td_HKB_Banner_Data_Container_Empty)

            'Draw the Header Banner and add
            Dim HKB_Header As HyperLink = New HyperLink()
            With HKB_Header
                ' Setting ImageUrl makes the HyperLink render as a linked image. NavigateUrl here
                ' is root-relative, unlike the app-relative tilde paths of the menu links.
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.HKB_Header_850x50.png")
                .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
                .ToolTip = "HKB Project Dashboard"
            End With
            td_HKB_Banner_Data_Container_Empty.Controls.Add(HKB_Header)

            'Create the Modules
            module_HKB_Rampart_MainMenu()
            module_HKB_Dashboard_Graphs()
            module_HKB_Dashboard_Reports()
            module_Modal_Help()

        End Sub 'OnInit
        ''' <summary>
        ''' Builds a reduced tree for the designer: banner, menu and graph section, with no
        ''' UpdatePanel, progress display, reports or help dialog, then renders it straight away.
        ''' The container's id is written as an attribute rather than through ID.
        ''' </summary>
        Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)

            'Stop doubleup of Controls
            Me.Controls.Clear()
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'Create HKB StyleSheetReference once in the Html within the head tags
            Dim hkb_StyleSheet_Obj As New HtmlLink
            With hkb_StyleSheet_Obj
                .ID = "HKB_Style"
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With

            'Draw the HKB Dynamic Response Component
            Dim hkb_ControlPlugin As New LiteralControl
            ' The comment text differs from the runtime one in OnInit, so the two render paths can
            ' be told apart in the emitted markup.
            hkb_ControlPlugin.Text = "<!-- cyneVik_Analytics HKB Rampart Control V1.0A for ASP.NET -->" & vbCrLf
            Me.Controls.Add(hkb_ControlPlugin)

            'Create the Container Panel
            Me.panelContainer = New Panel
            With Me.panelContainer
                .Attributes.Add("id", Me.ID & "_panel_HKB_Dashboard")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            ' Unlike OnInit, the panel is added directly to Me.Controls because no UpdatePanel
            ' exists on this path.
            Me.Controls.Add(Me.panelContainer)

            'Create Container Table
            Dim table_HKB_Container As New Table
            With table_HKB_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .BackColor = Me.BackColor
                .Attributes.Add("border", "0")
            End With
            Me.panelContainer.Controls.Add(table_HKB_Container)

            'Create Table Row 1 (50px height | 850 width)
            Dim trow_HKB_Banner As New TableRow
            table_HKB_Container.Controls.Add(trow_HKB_Banner)
            Dim td_HKB_Banner_Data_Container_Empty As New TableCell
            With td_HKB_Banner_Data_Container_Empty
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            trow_HKB_Banner.Controls.Add(td_HKB_Banner_Data_Container_Empty)

            'Draw the Header Banner and add
            Dim HKB_Header As HyperLink = New HyperLink()
            With HKB_Header
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.HKB_Header_850x50.png")
                .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
            End With
            td_HKB_Banner_Data_Container_Empty.Controls.Add(HKB_Header)

            'Create the Modules
            module_HKB_Rampart_MainMenu()
            module_HKB_Dashboard_Graphs()
            ' Renders the tree just built into the designer's writer.
            RenderContents(writer)

        End Sub 'RenderDesignMode
#End Region

#Region "HKB Rampart Component - Main Menu"
        ''' <summary>
        ''' Builds the top strip: one table row holding a 2x2 grid of image links to the four HKB
        ''' pages, a summary cell with domain, attack count and last attack date, and an empty
        ''' spacer cell. The three summary labels are kept in fields so that OnLoad can replace
        ''' their placeholder text on the first load.
        ''' </summary>
        Private Sub module_HKB_Rampart_MainMenu()

            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'DEFINE the menu table
            Dim table_HKB_MainMenu As New Table

            'Define other subMenuItems
            Dim imageButton_Landings As HyperLink
            Dim imageButton_Keywords As HyperLink
            Dim imageButton_Crawlers As HyperLink
            Dim imagebutton_Rampart As HyperLink

            'Create Table
            With table_HKB_MainMenu
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Attributes.Add("border", "0")
            End With
            ' Appended to panelContainer right after the banner table, so it renders directly
            ' beneath the banner.
            Me.panelContainer.Controls.Add(table_HKB_MainMenu)

            'Create Table Row 1 (64px height | 700 width)
            Dim trow_Main_Menu_01 As New TableRow
            table_HKB_MainMenu.Controls.Add(trow_Main_Menu_01)

            'Create Table Cell
            Dim tcell_MainMenu_Summary As New TableCell
            With tcell_MainMenu_Summary
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                ' 300px holds two 150px link cells side by side; the grid has two such rows of
                ' 32px, filling the 64px row height.
                .Style.Add(HtmlTextWriterStyle.Width, "300px")
            End With
            trow_Main_Menu_01.Controls.Add(tcell_MainMenu_Summary)

            'Create SubMenuItemTable Container
            Dim table_HKB_MainMenu_Summary As New Table
            With table_HKB_MainMenu_Summary
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "300px")
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
            End With
            tcell_MainMenu_Summary.Controls.Add(table_HKB_MainMenu_Summary)

            'Create the table Row for the SubMenu
            Dim trow_Main_Menu_Summary_01 As New TableRow
            table_HKB_MainMenu_Summary.Controls.Add(trow_Main_Menu_Summary_01)

            'Create the First SubMenuItem
            Dim tcell_MainMenu_Summary_ImageButton_LandingPage As New TableCell
            With tcell_MainMenu_Summary_ImageButton_LandingPage
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            trow_Main_Menu_Summary_01.Controls.Add(tcell_MainMenu_Summary_ImageButton_LandingPage)

            'Create the First Sub Menu Item
            imageButton_Landings = New HyperLink()
            With imageButton_Landings
                ' Each link ID is Me.ID plus a fixed suffix, so two instances on one page still
                ' get distinct IDs as long as their own IDs differ.
                .ID = Me.ID & "_hl_LandingPage_Link"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Landings.png")
                ' The menu links use app-relative paths; HyperLink resolves the tilde against the
                ' application root when rendering.
                .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
                .Target = "_self"
                .ToolTip = "Examine actual current page landing results from search engines"

            End With
            tcell_MainMenu_Summary_ImageButton_LandingPage.Controls.Add(imageButton_Landings)

            'Create the Second Sub Menu Item
            Dim tcell_MainMenu_Summary_ImageButton_Keywords As New TableCell
            With tcell_MainMenu_Summary_ImageButton_Keywords
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            trow_Main_Menu_Summary_01.Controls.Add(tcell_MainMenu_Summary_ImageButton_Keywords)

            'Create the Second Sub Menu Item
            imageButton_Keywords = New HyperLink()
            With imageButton_Keywords
                .ID = Me.ID & "_hl_Keywords_Link"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Keywords.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Keyword.aspx"
                .Target = "_self"
                .ToolTip = "This is a detailed view into the actual keywords used to locate your website."
            End With
            tcell_MainMenu_Summary_ImageButton_Keywords.Controls.Add(imageButton_Keywords)

            'Create Table Row 2 (32px height | 700 width)
            Dim trow_Main_Menu_Summary_02 As New TableRow
            table_HKB_MainMenu_Summary.Controls.Add(trow_Main_Menu_Summary_02)

            'Create the Third Sub Menu Item
            Dim tcell_MainMenu_Summary_ImageButton_Crawlers As New TableCell
            With tcell_MainMenu_Summary_ImageButton_Crawlers
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            trow_Main_Menu_Summary_02.Controls.Add(tcell_MainMenu_Summary_ImageButton_Crawlers)

            'Create the third SubMenu Item
            imageButton_Crawlers = New HyperLink()
            With imageButton_Crawlers
                .ID = Me.ID & "_hl_Crawlers_Link"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Crawlers.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
                .Target = "_self"
                .ToolTip = "Examine and confirm that your website is being crawled by search engines."
            End With
            tcell_MainMenu_Summary_ImageButton_Crawlers.Controls.Add(imageButton_Crawlers)

            'Create the 4th Sub Menu Item
            Dim tcell_MainMenu_Summary_ImageButton_Rampart As New TableCell
            With tcell_MainMenu_Summary_ImageButton_Rampart
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
            End With
            trow_Main_Menu_Summary_02.Controls.Add(tcell_MainMenu_Summary_ImageButton_Rampart)

            'Create the fourth SubMenu Item
            imagebutton_Rampart = New HyperLink()
            With imagebutton_Rampart
                .ID = Me.ID & "_hl_Rampart_Link"
                ' Only the Rampart link uses the _ON image, which marks this page as the active
                ' one of the four entries; the other three use their plain images.
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Rampart_ON.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Rampart.aspx"
                .Target = "_self"
                .ToolTip = "This is a primitive defense system built into the HKB project, to protect your website from bad crawlers"
            End With
            tcell_MainMenu_Summary_ImageButton_Rampart.Controls.Add(imagebutton_Rampart)

            'Create the second table cell (350px width | 64px height + Image on the left)
            Dim tcell_MainMenu_Summary_Data1 As New TableCell
            With tcell_MainMenu_Summary_Data1
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "350px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                ' The status background is an embedded image drawn once, without repeating, behind
                ' the summary figures.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.HKB_BG_StatusPanel_300x64.png"))
                .Style.Add("background-repeat", "no-repeat")
                .VerticalAlign = VerticalAlign.Top
            End With
            trow_Main_Menu_01.Controls.Add(tcell_MainMenu_Summary_Data1)

            'Create SubTable Container (2 columns (240  |  100))
            Dim table_HKB_Summary_Data_Container As New Table
            With table_HKB_Summary_Data_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "340px")
                .Attributes.Add("border", "0")
            End With
            tcell_MainMenu_Summary_Data1.Controls.Add(table_HKB_Summary_Data_Container)

            'Create TableRow for Summary Data
            Dim trow_HKB_Sumamry_Data_Blank As New TableRow
            table_HKB_Summary_Data_Container.Controls.Add(trow_HKB_Sumamry_Data_Blank)

            'Create Data Row01 ==> Reserved for Domain Name
            Dim tcell_HKB_Summary_Data_Reserved As New TableCell
            With tcell_HKB_Summary_Data_Reserved
                ' Spans both columns of the 240/100 summary table so the domain name can use the
                ' whole 340px width.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "22px")
                .Style.Add(HtmlTextWriterStyle.Width, "340")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            End With
            trow_HKB_Sumamry_Data_Blank.Controls.Add(tcell_HKB_Summary_Data_Reserved)

            'Create the Reserved Label
            lbl_HKB_Rampart_DomainName = New Label
            With lbl_HKB_Rampart_DomainName
                ' Caption text takes Text_FontColor and the figures take TextValue_FontColor; both
                ' come from ViewState and are empty strings when unset.
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                ' Placeholder text; OnLoad overwrites it with the request host on the first load.
                .Text = "www.yourdomain.com"
            End With
            tcell_HKB_Summary_Data_Reserved.Controls.Add(lbl_HKB_Rampart_DomainName)

            'Create Next DataRow (Crawler Attack Count)
            Dim trow_HKB_Crawler_Attack_Count As New TableRow
            table_HKB_Summary_Data_Container.Controls.Add(trow_HKB_Crawler_Attack_Count)

            'Create Data Row02 ==> Crawler Attack Count
            Dim tcell_HKB_Summary_Data_Crawler_Attack_Count_Description As New TableCell
            With tcell_HKB_Summary_Data_Crawler_Attack_Count_Description
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Crawler Attack Count:"
            End With
            trow_HKB_Crawler_Attack_Count.Controls.Add(tcell_HKB_Summary_Data_Crawler_Attack_Count_Description)

            'Create Data Row02 ==> Crawler_Attack_Value
            Dim tcell_HKB_Crawler_Attack_Count_Value As New TableCell
            With tcell_HKB_Crawler_Attack_Count_Value
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            trow_HKB_Crawler_Attack_Count.Controls.Add(tcell_HKB_Crawler_Attack_Count_Value)
            'UnifiedVars - Label
            lbl_HKB_Rampart_AttackCount = New Label
            With lbl_HKB_Rampart_AttackCount
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                ' Placeholder only; on the first load OnLoad writes the real count, formatted with
                ' thousands grouping.
                .Text = "15"
            End With
            tcell_HKB_Crawler_Attack_Count_Value.Controls.Add(lbl_HKB_Rampart_AttackCount)


            'Create the LastAttackDate data row
            Dim trow_HKB_Crawler_Attack_LastAttackDate As New TableRow
            table_HKB_Summary_Data_Container.Controls.Add(trow_HKB_Crawler_Attack_LastAttackDate)

            'Create Description for Last Attack Date
            Dim tcell_HKB_Summary_Data_Crawler_Attack_LastAttackDateTime_Description As New TableCell
            With tcell_HKB_Summary_Data_Crawler_Attack_LastAttackDateTime_Description
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Last Attack Date:"
            End With
            trow_HKB_Crawler_Attack_LastAttackDate.Controls.Add(tcell_HKB_Summary_Data_Crawler_Attack_LastAttackDateTime_Description)

            'Create LastAttackDateTime Value
            Dim tcell_HKB_Crawler_Attack_lastAttackDate_Value As New TableCell
            With tcell_HKB_Crawler_Attack_lastAttackDate_Value
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            trow_HKB_Crawler_Attack_LastAttackDate.Controls.Add(tcell_HKB_Crawler_Attack_lastAttackDate_Value)
            'Create the Label for the LastAttackDate
            lbl_HKB_Rampart_RecentAttackTime = New Label
            With lbl_HKB_Rampart_RecentAttackTime
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                ' Value kept when OnLoad's first-load branch does not run; the short date pattern
                ' follows the thread's current culture.
                .Text = DateTime.Now.ToShortDateString
            End With
            tcell_HKB_Crawler_Attack_lastAttackDate_Value.Controls.Add(lbl_HKB_Rampart_RecentAttackTime)

            'Create the third table cell (200px width | 64px height)
            Dim tcell_MainMenu_Summary_Data2 As New TableCell
            With tcell_MainMenu_Summary_Data2
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            ' The third cell is empty and only reserves width, so the row's cells total 300 + 350
            ' + 200 = 850px.
            trow_Main_Menu_01.Controls.Add(tcell_MainMenu_Summary_Data2)

        End Sub
#End Region
#Region " HKB Rampart Component - Dashboard Graphs"
        ''' <summary>
        ''' Adds the graph section: a titled header strip, then a row with a 200px left menu holding
        ''' the attack-time image button and a 650px right cell that
        ''' module_HKB_Graph_Rampart_AttacksTime fills. The right cell is kept in a field because
        ''' the graph module appends to it after this method creates it.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Graphs()

            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'Create Panel for JavaScriptInsert
            Dim panelContainerGraph As New Panel
            With panelContainerGraph
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            'Add the containerDiv to the DashboardContainerDiv
            panelContainer.Controls.Add(panelContainerGraph)

            'Create Drawing grid for the Dashboard Page
            Dim table_HKB_Dash As New Table
            With table_HKB_Dash
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            'Add the table to the graph panel
            panelContainerGraph.Controls.Add(table_HKB_Dash)

            'Create Table Row 0 - Menu Strip
            'Add the Table Row To the Table
            Dim trow_Dash00 As New TableRow
            table_HKB_Dash.Controls.Add(trow_Dash00)
            'Create row 00 table cell
            Dim tcell_Dash00 As New TableCell
            With tcell_Dash00
                ' ColumnSpan 2 lets the header strip cover both the menu column and the graph
                ' column of the next row.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                ' The section title is drawn by the embedded background image at the left; the
                ' cell itself holds no text.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.img_Rampart_ChartsGraphs.png"))
                .Style.Add("background-position", "left center")
                .Style.Add("background-repeat", "no-repeat")
            End With
            'Add the content to the TableRow
            trow_Dash00.Controls.Add(tcell_Dash00)

            'Create Table Row 1 - Keywords
            'Add the Table Row To the Table
            Dim trow_Dash01 As New TableRow
            table_HKB_Dash.Controls.Add(trow_Dash01)
            'Create row 01 table cell
            Dim tcell_Dash01 As New TableCell
            With tcell_Dash01
                .Style.Add(HtmlTextWriterStyle.Height, "250px")
                ' Left menu column 200px plus the 650px graph cell gives an 850px row, the same
                ' width as the banner.
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .VerticalAlign = VerticalAlign.Top
            End With
            'Add the content to the TableRow
            trow_Dash01.Controls.Add(tcell_Dash01)
            'create Table Container
            'Create MenuGrid
            Dim table_HKB_Dash_01_Container As New Table
            With table_HKB_Dash_01_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Attributes.Add("border", "0")
            End With
            tcell_Dash01.Controls.Add(table_HKB_Dash_01_Container)
            'Create Table Row 1 - Menu Strip
            Dim trow_Dash01_01 As New TableRow
            table_HKB_Dash_01_Container.Controls.Add(trow_Dash01_01)
            'Create Table Cell 1
            Dim tcell_Dash01_01 As New TableCell
            With tcell_Dash01_01
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trow_Dash01_01.Controls.Add(tcell_Dash01_01)
            'Create Menu Strip Dropdown Menu as Image Button
            Dim imageButton_SummaryData_Keywords As New ImageButton
            With imageButton_SummaryData_Keywords
                'Set the UniqueID for the Insert Pag Div Function
                .ID = Me.ID & "_ib_SE_AttackTime_Graph"
                .ImageAlign = ImageAlign.AbsMiddle
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_SE_AttackTime_Graph.png")
                ' The handler is attached on every request because the button is recreated each
                ' time; without it a posted-back click would reach no subscriber and nothing would
                ' change.
                AddHandler .Click, AddressOf ib_SE_Graph_AttackTime_Click
            End With
            tcell_Dash01_01.Controls.Add(imageButton_SummaryData_Keywords)
            Dim trigger_attackTime_SE_Graph_Container As New AsyncPostBackTrigger
            With trigger_attackTime_SE_Graph_Container
                ' ControlID repeats the button's ID string exactly; change both together, or the
                ' trigger names a control that does not exist.
                .ControlID = Me.ID & "_ib_SE_AttackTime_Graph"
                ' EventName names the ImageButton's Click event as the one that starts the async
                ' postback.
                .EventName = "click"
            End With
            ' Requires updatePanel_HKB_Container to exist already, which OnInit guarantees by
            ' creating it before calling this module.
            Me.updatePanel_HKB_Container.Triggers.Add(trigger_attackTime_SE_Graph_Container)

            'Create table Cell for the td_HKB_Graph_Container_Image_Container
            Me.td_HKB_Graph_Container_Image_Container = New TableCell
            With td_HKB_Graph_Container_Image_Container
                ' A fixed 650x450 cell; the graph panel placed inside it is also 650px wide.
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .VerticalAlign = VerticalAlign.Top
            End With
            ' The cell is added to the row before it is filled; the graph module appends into it
            ' through the field.
            trow_Dash01.Controls.Add(td_HKB_Graph_Container_Image_Container)

            'Create the Entire Graph Module of the Dashboard
            module_HKB_Graph_Rampart_AttacksTime()

        End Sub 'module_HKB_Dashboard_Graphs
        ''' <summary>
        ''' Fills the graph cell with a panel holding a header row, a 400px image row between two
        ''' 16px gap rows, and the graph image. It also adds a hidden, absolutely positioned tooltip
        ''' div directly to this control, outside the async panel. The image keeps its fixed path
        ''' until OnLoad or the graph click handler assigns a new URL.
        ''' </summary>
        Private Sub module_HKB_Graph_Rampart_AttacksTime()
            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''                      Javascript Insert                   ''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Create ImageAttackTime ToolTip Container
            Me.panel_RampartGraph_AttackTime = New Panel
            With Me.panel_RampartGraph_AttackTime
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .Visible = True 'default to on
            End With
            td_HKB_Graph_Container_Image_Container.Controls.Add(Me.panel_RampartGraph_AttackTime)

            'Create TABLE
            Dim table_Rampart_Container As New Table
            'define the TABLE
            With table_Rampart_Container
                ' The table takes this control's own CssClass and the Background_Color string,
                ' which is empty when unset.
                .CssClass = Me.CssClass
                .CellPadding = 0
                .CellSpacing = 0
                ' 96% of the 650px panel leaves a strip at the right edge of the cell.
                .Style.Add(HtmlTextWriterStyle.Width, "96%")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Me.Background_Color)
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            'Add the table to the panel_Rampart_AttackTime
            Me.panel_RampartGraph_AttackTime.Controls.Add(table_Rampart_Container)

            'Create ROW (26 px)
            Dim row_01 As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_01)
            'Cell
            Dim cell_RR_ATTACK_Header As New TableCell
            With cell_RR_ATTACK_Header
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .VerticalAlign = VerticalAlign.Middle
            End With
            row_01.Controls.Add(cell_RR_ATTACK_Header)
            'Label_EXPAND_BUTTON_HEADER
            Dim lbl_RR_ATTACK_Header_Field As New Label
            With lbl_RR_ATTACK_Header_Field
                .CssClass = Me.CssStyle_LabelText
                ' The &nbsp; is kept because Label text is written as raw markup; it adds a space
                ' before the help icon.
                .Text = "Attack Times Sorted By Hour of Day&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            '(Unified Javascript Control Button)
            cell_RR_ATTACK_Header.Controls.Add(lbl_RR_ATTACK_Header_Field)
            'create and add the help file button
            Dim imageButton_RR_ATTACK_Header_Help As New Image
            With imageButton_RR_ATTACK_Header_Help
                ' The help icon's server ID is Me.ID plus a fixed suffix. It is a plain Image with
                ' only a pointer cursor and no server-side click handling in this class.
                .ID = Me.ID & "_Rampart_Graph_Statistics_Time_HelpIcon"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            cell_RR_ATTACK_Header.Controls.Add(imageButton_RR_ATTACK_Header_Help)

            'Create ROW (16 px - Upper Gap)
            Dim row_02 As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_02)
            'Cell (16px)
            Dim cell_RR_ATTACK_UpperGap As New TableCell
            With cell_RR_ATTACK_UpperGap
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            row_02.Controls.Add(cell_RR_ATTACK_UpperGap)

            'Create ROW (400 px - Image Width Constrained to Native)
            Dim row_03 As New TableRow
            'Add to the table
            table_Rampart_Container.Controls.Add(row_03)
            'Cell (400 by ~600)
            Dim cell_RR_ATTACK_Image As New TableCell
            With cell_RR_ATTACK_Image
                .ColumnSpan = 1
                ' A 400px row with bottom alignment, so a shorter graph image sits on the row's
                ' lower edge.
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .VerticalAlign = VerticalAlign.Bottom
            End With
            row_03.Controls.Add(cell_RR_ATTACK_Image)

            'Create and Add Graph Image
            img_RampartGraph_AttackTime_Field = New Image
            With img_RampartGraph_AttackTime_Field
                ' The starting URL is app-relative; OnLoad replaces it on the first load, and the
                ' graph click handler on async postbacks.
                .ImageUrl = "~/cyneVik/HKB/images/HKB_RampartGraph_AttackTime.png"
                .ImageAlign = ImageAlign.AbsMiddle
            End With
            cell_RR_ATTACK_Image.Controls.Add(img_RampartGraph_AttackTime_Field)

            'Create ROW (16 px - Lower Gap)
            Dim row_04 As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_04)
            'Cell (16px)
            Dim cell_RR_ATTACK_LowerGap As New TableCell
            With cell_RR_ATTACK_LowerGap
                .ColumnSpan = 1
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            row_04.Controls.Add(cell_RR_ATTACK_LowerGap)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''                Rampart Attack_Time Tooltip               ''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'This can only be rendered one time per page because of the UniqueID
            'Create the DIV ToolTip (IMPORT) > [PartialFunnel.Div_ToolTip]
            Dim td_ToolTip_Container As New Panel()
            With td_ToolTip_Container
                ' The id is written through Attributes rather than ID, so the rendered id is
                ' exactly Me.ID plus the suffix and no naming container changes it.
                .Attributes.Add("id", Me.ID & "_AttackTimeGraph_ToolTip")
                .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                ' Visibility hidden keeps the div out of sight while it still takes part in
                ' layout; absolute position and z-index 1000 let it float above the dashboard once
                ' it is made visible.
                .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")
            End With
            ' Added to Me.Controls, not to panelContainer, so async postbacks do not redraw it.
            Me.Controls.Add(td_ToolTip_Container)

            'Create the TABLE to draw the divToolTip Container
            Dim table_divToolTip_Inner_Container As New Table
            'Format the Table
            With table_divToolTip_Inner_Container
                .BorderColor = System.Drawing.Color.Wheat
                .BorderStyle = BorderStyle.Solid
                .BorderWidth = 1
                .Style.Add(HtmlTextWriterStyle.Width, "310px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                .Style.Add(HtmlTextWriterStyle.Left, "0px")
                .Style.Add(HtmlTextWriterStyle.Top, "0px")
            End With
            'Add to HKB_div_Partial_ToolTip_Detail > div_Partial_ToolTip
            td_ToolTip_Container.Controls.Add(table_divToolTip_Inner_Container)

            'Create TABLE ROWs
            Dim row_ToolTipHeader_00 As New TableRow
            'Add the Rows to the table
            table_divToolTip_Inner_Container.Controls.Add(row_ToolTipHeader_00)
            'Create CELL Header (100% Width)
            Dim cell_ToolTipHeader_00 As New TableCell
            With cell_ToolTipHeader_00
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .VerticalAlign = VerticalAlign.Middle
            End With
            'Add the Cells to the Rows
            row_ToolTipHeader_00.Controls.Add(cell_ToolTipHeader_00)
            'Create the contents of the Content Cell
            'Add_Literal_for_ToolTip_Field ( display none when not active )
            Dim lit_ToolTipContent_00 As New LiteralControl
            With lit_ToolTipContent_00
                ' The help paragraphs are built as raw HTML by concatenation, with CssStyle_Text
                ' inserted into each class attribute as given; the wording is fixed English text.
                .Text = "<p class=""" & Me.CssStyle_Text & """ " & _
                        "style=""font-weight: bold; margin: 5px; color: gold;"">Attack Times Graph Tool Tip</p>" & _
                        "<p class=""" & Me.CssStyle_Text & """ " & _
                        "style=""margin: 10px; color: white;"">This is a graph showing what time of the day that " & _
                        "the bad crawler landed on your website.</p>" & _
                        "<p class=""" & Me.CssStyle_Text & """ " & _
                        "style=""margin: 10px; color: white;"" " & _
                        ">Use this graph to quickly determine the most aggressive time of day that these attacks occur.</p>" & _
                        "<p class=""" & Me.CssStyle_Text & """ " & _
                        "style=""margin: 10px; color: white;"" " & _
                        ">Massive attacks that occur during your business hours are most likely a direct attack against your website. " & _
                        "Sporactic attacks are most likely bad crawlers just harvesting email addresses so they can spam you. " & _
                        "Small rapid attacks are bad crawlers looking to exploit and steal data from your site, or are trying to crack " & _
                        "user passwords</p><p class=""" & Me.CssStyle_Text & """ " & _
                        "style=""margin: 10px; color: white;"" " & _
                        ">The Rampart feature of HKB Project is designed to protect your website from " & _
                        "a known list of bad crawlers. These bad crawlers merely product false accounting reports for page clicks, and consume precious bandwidth for legitimate users.</p>"
            End With
            cell_ToolTipHeader_00.Controls.Add(lit_ToolTipContent_00)

        End Sub 'module_HKB_Graph_Rampart_AttacksTime
#End Region
#Region "Module_HKB_Dashboard_Reports"
        ''' <summary>
        ''' Adds the reports section: a header strip, a left column of three image buttons
        ''' (blacklist, attack count, seven-day journal) and a 650px right cell that all three
        ''' report panels share. Each button gets a Click handler and an AsyncPostBackTrigger whose
        ''' ControlID repeats its ID, in the same pattern as the graph button.
        ''' </summary>
        Private Sub module_HKB_Dashboard_Reports()
            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'Create Panel for JavaScriptInsert
            Dim panelContainerReports As New Panel
            With panelContainerReports
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            End With
            'Add the containerDiv to the DashboardContainerDiv
            panelContainer.Controls.Add(panelContainerReports)

            'Create Drawing grid for the Dashboard Page
            Dim table_HKB_Dash As New Table
            With table_HKB_Dash
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
                .Attributes.Add("border", "0")
            End With
            'Add the table to the reports panel
            panelContainerReports.Controls.Add(table_HKB_Dash)

            'Create Table Row 3 - Menu Strip
            'Add the Table Row To the Table
            Dim trow_Dash02 As New TableRow
            table_HKB_Dash.Controls.Add(trow_Dash02)
            'Create row 02 table cell
            Dim tcell_Dash02 As New TableCell
            With tcell_Dash02
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                ' The title is drawn by an embedded background image, as in the graph section.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.img_Rampart_DataReports.png"))
                .Style.Add("background-position", "left center")
                .Style.Add("background-repeat", "no-repeat")
            End With
            'Add the content to the TableRow
            trow_Dash02.Controls.Add(tcell_Dash02)

            'Create Table Row 4 - Rampart Actions
            'Create the Dashboard Column Section Header (200px Wide)
            Dim trow_Dash03 As New TableRow
            table_HKB_Dash.Controls.Add(trow_Dash03)
            'Create the DashboardTable Header 01
            Dim tcell_Dash03 As New TableCell
            With tcell_Dash03
                .Style.Add(HtmlTextWriterStyle.Height, "250px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
                .VerticalAlign = VerticalAlign.Top
            End With
            'Add the contents to the DashboardTable Row
            trow_Dash03.Controls.Add(tcell_Dash03)

            'CREATE  Table Start
            Dim table_HKB_Dash_Reports_Container As New Table
            With table_HKB_Dash_Reports_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
                .Attributes.Add("border", "0")
            End With
            tcell_Dash03.Controls.Add(table_HKB_Dash_Reports_Container)

            'Create Table Row 1 - Blacklist Report Button
            Dim trow_Dash03_01 As New TableRow
            table_HKB_Dash_Reports_Container.Controls.Add(trow_Dash03_01)
            'Create Table Cell 1
            Dim tcell_Dash03_01 As New TableCell
            With tcell_Dash03_01
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trow_Dash03_01.Controls.Add(tcell_Dash03_01)
            Dim imageButton_Rampart_Report_blacklist As New ImageButton
            With imageButton_Rampart_Report_blacklist
                'Set the UniqueID for the Insert Pag Div Function
                .ID = Me.ID & "_ib_SE_Blacklist_Report"
                .ImageAlign = ImageAlign.AbsMiddle
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_SE_Blacklist_Report.png")
                ' A click runs ib_SE_Report_Blacklist_Click, which shows only the blacklist panel
                ' and rebuilds its rows.
                AddHandler .Click, AddressOf ib_SE_Report_Blacklist_Click
            End With
            tcell_Dash03_01.Controls.Add(imageButton_Rampart_Report_blacklist)
            Dim trigger_Rampart_Report_blacklist_Container As New AsyncPostBackTrigger
            With trigger_Rampart_Report_blacklist_Container
                .ControlID = Me.ID & "_ib_SE_Blacklist_Report"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Container.Triggers.Add(trigger_Rampart_Report_blacklist_Container)

            'Create Table Row 2 - Attack Report Button
            Dim trow_Dash03_02 As New TableRow
            table_HKB_Dash_Reports_Container.Controls.Add(trow_Dash03_02)
            'Create Table Cell 1
            Dim tcell_Dash03_02 As New TableCell
            With tcell_Dash03_02
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trow_Dash03_02.Controls.Add(tcell_Dash03_02)
            Dim imageButton_Rampart_DirectAttack_Report As New ImageButton
            With imageButton_Rampart_DirectAttack_Report
                'Set the UniqueID for the Insert Pag Div Function
                .ID = Me.ID & "_ib_SE_DirectAttacks_Report"
                .ImageAlign = ImageAlign.AbsMiddle
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_SE_AttackCount_Report.png")
                ' Wired to ib_SE_Report_DirectAttacks_Click, which fills the attack container
                ' through generate_HKB_Report_Rampart_ByName.
                AddHandler .Click, AddressOf ib_SE_Report_DirectAttacks_Click
            End With
            tcell_Dash03_02.Controls.Add(imageButton_Rampart_DirectAttack_Report)
            'respond to the click Event
            Dim trigger_Rampart_DirectAttack_Report_Container As New AsyncPostBackTrigger
            With trigger_Rampart_DirectAttack_Report_Container
                .ControlID = Me.ID & "_ib_SE_DirectAttacks_Report"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Container.Triggers.Add(trigger_Rampart_DirectAttack_Report_Container)

            'Create Table Row 3 - Rampart Journel
            Dim trow_Dash03_03 As New TableRow
            table_HKB_Dash_Reports_Container.Controls.Add(trow_Dash03_03)
            'Create Table Cell 1
            Dim tcell_Dash03_03 As New TableCell
            With tcell_Dash03_03
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            trow_Dash03_03.Controls.Add(tcell_Dash03_03)
            Dim imageButton_Rampart_Journel_Report As New ImageButton
            With imageButton_Rampart_Journel_Report
                'Set the UniqueID for the Insert Pag Div Function
                .ID = Me.ID & "_ib_SE_AttackJournel_Report"
                .ImageAlign = ImageAlign.AbsMiddle
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_SE_7Day_AttackJournel.png")
                ' Wired to ib_SE_Report_AttackJournel_7Day_Click, which fills the journal
                ' container with collapsed day groups.
                AddHandler .Click, AddressOf ib_SE_Report_AttackJournel_7Day_Click
            End With
            tcell_Dash03_03.Controls.Add(imageButton_Rampart_Journel_Report)
            'respond to the click Event
            Dim trigger_Rampart_Journel_Report_Container As New AsyncPostBackTrigger
            With trigger_Rampart_Journel_Report_Container
                .ControlID = Me.ID & "_ib_SE_AttackJournel_Report"
                .EventName = "click"
            End With
            Me.updatePanel_HKB_Container.Triggers.Add(trigger_Rampart_Journel_Report_Container)

            'Create table Cell for the td_HKB_Report_Container_Data_Container
            Me.td_HKB_Report_Container_Data_Container = New TableCell
            With td_HKB_Report_Container_Data_Container
                .Style.Add(HtmlTextWriterStyle.Height, "450px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")
                .VerticalAlign = VerticalAlign.Top
            End With
            ' The cell is added before the report modules run, because each module appends its
            ' panel to it through the field.
            trow_Dash03.Controls.Add(td_HKB_Report_Container_Data_Container)

            'Create The Report Modules
            module_HKB_Report_Rampart_Blacklist()
            module_HKB_Report_Rampart_Attack()
            module_HKB_Report_Rampart_Journel_7Day()


        End Sub 'module_HKB_Dashboard_Reports
        ''' <summary>
        ''' Builds the attack-count report shell: an 800px scrolling panel with a two-column header
        ''' row (title with help icon, and Count) and a spanning row holding
        ''' panel_RampartReport_Attack_Report_Container, which generate_HKB_Report_Rampart_ByName
        ''' later fills with one block per record.
        ''' </summary>
        Private Sub module_HKB_Report_Rampart_Attack()

            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'Create Attack Report Container
            Me.panel_RampartReport_Attack = New Panel
            With Me.panel_RampartReport_Attack
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                ' Vertical scrollbars let the 800px panel hold any number of report blocks without
                ' growing the page.
                .ScrollBars = ScrollBars.Vertical
                .Visible = True 'Default to on
            End With
            td_HKB_Report_Container_Data_Container.Controls.Add(Me.panel_RampartReport_Attack)

            'Create TABLE
            Dim table_Rampart_Container As New Table
            'define the TABLE
            With table_Rampart_Container
                .CssClass = Me.CssClass
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Me.Background_Color)
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            'Add the table to the panel_RampartReport_Attack
            Me.panel_RampartReport_Attack.Controls.Add(table_Rampart_Container)

            'Create ROW
            Dim row_Header As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_Header)
            'Build the Table Header Cells CrawlerCount
            Dim cell_Rampart_DirectAttack_Report_Header As New TableCell
            With cell_Rampart_DirectAttack_Report_Header
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                ' An 80% title column and a 20% count column; the per-record blocks use 80% and
                ' 10% for the same pair.
                .Style.Add(HtmlTextWriterStyle.Width, "80%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .VerticalAlign = VerticalAlign.Middle
            End With
            row_Header.Controls.Add(cell_Rampart_DirectAttack_Report_Header)
            'Create the Label
            Dim label_Rampart_DirectAttack_Report_Header_Date As New Label
            With label_Rampart_DirectAttack_Report_Header_Date
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Rampart Report - These crawlers have been declined access"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            End With
            'Add to the table cell(s)
            cell_Rampart_DirectAttack_Report_Header.Controls.Add(label_Rampart_DirectAttack_Report_Header_Date)
            'Create and add the help file button
            Dim help_CrawlerCount As New Image
            With help_CrawlerCount
                .ID = Me.ID & "_Rampart_Report_Attack_Count_HelpIcon"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            cell_Rampart_DirectAttack_Report_Header.Controls.Add(help_CrawlerCount)

            'Build the Table Header Cells CrawlerCount Data
            Dim cell_Rampart_DirectAttack_Report_Header_Name As New TableCell
            With cell_Rampart_DirectAttack_Report_Header_Name
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "20%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .VerticalAlign = VerticalAlign.Middle
            End With
            row_Header.Controls.Add(cell_Rampart_DirectAttack_Report_Header_Name)
            'Create the Label
            Dim label_Rampart_DirectAttack_Report_Header_pageEntered As New Label
            With label_Rampart_DirectAttack_Report_Header_pageEntered
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Count"
            End With
            'Add to the table cell(s)
            cell_Rampart_DirectAttack_Report_Header_Name.Controls.Add(label_Rampart_DirectAttack_Report_Header_pageEntered)

            'Create the DirectAttack_Report Row
            Dim row_Header2 As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_Header2)
            'Build the Table Header Cells CrawlerCount Row
            Dim cell_Rampart_DirectAttack_Report_header3 As New TableCell
            With cell_Rampart_DirectAttack_Report_header3
                ' Spans both header columns so the inner container can take the whole 625px table
                ' width.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With
            row_Header2.Controls.Add(cell_Rampart_DirectAttack_Report_header3)
            'Add the Panel that will be populated with the actual Rampart Report
            Me.panel_RampartReport_Attack_Report_Container = New Panel
            With Me.panel_RampartReport_Attack_Report_Container
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
            End With
            cell_Rampart_DirectAttack_Report_header3.Controls.Add(Me.panel_RampartReport_Attack_Report_Container)

        End Sub 'module_HKB_Report_Rampart_Attack
        ''' <summary>
        ''' Fills the attack report on postbacks only; on a first load it adds nothing. It asks
        ''' HKB_Rampart_Report_AttackCount for a record count, sizes an array from it, has
        ''' create_Rampart_AttackCount_Report fill the array, then appends one two-level table per
        ''' record. Because OnInit recreates the containers empty on every request, these rows exist
        ''' only in the response being built and are regenerated on each click.
        ''' </summary>
        Private Sub generate_HKB_Report_Rampart_ByName()

            'Check for Login Redirect
            If (Me.Page.IsPostBack) Then
                Dim XML_Read_Flag As Integer 'Catch all error
                'set the Rampart_Report_Directory
                Dim hkb_Rampart_ReportHandle As New HKB_Rampart_Report_AttackCount
                'Pass In BY_REF the RankByName
                Dim arraySize As Integer = hkb_Rampart_ReportHandle.get_Report_Count()
                ' VB array bounds are upper indexes, so Dim a(arraySize) holds arraySize + 1
                ' elements. With arraySize 3 the array has indexes 0 to 3, and the loop below
                ' reads 0, 1 and 2.
                Dim Rampart_Report_Row(arraySize) As structure_Rampart_Report_AttackCount
                'Go get the Data
                XML_Read_Flag = hkb_Rampart_ReportHandle.create_Rampart_AttackCount_Report(Rampart_Report_Row, arraySize)
                ' Iterates the count fetched before the fill call; with a count of 0 the body
                ' never runs and only the header shows.
                For index = 0 To arraySize - 1
                    'Create Container for Main and Sub Grid
                    Dim gridHeader_GridContainer As Table
                    Dim gridHeader_Data As Table

                    ''''''''''''''''''''''
                    ''    Header Name   ''
                    ''''''''''''''''''''''
                    gridHeader_GridContainer = New Table
                    ' Each record gets its own 625px outer table: the first row is the name and
                    ' count header, the second holds a nested table with the detail fields.
                    With gridHeader_GridContainer
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    panel_RampartReport_Attack_Report_Container.Controls.Add(gridHeader_GridContainer)
                    'Create TOP ROW for Container Table
                    Dim row_GridHeader00 As New TableRow
                    gridHeader_GridContainer.Controls.Add(row_GridHeader00)
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''                Rampart Name Row                                                  ''
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create empty cell to expand the row to the size of the container
                    Dim cell_gridHeader00 As New TableCell
                    With cell_gridHeader00
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                    End With
                    'Add Cell
                    row_GridHeader00.Controls.Add(cell_gridHeader00)
                    'Populate Cell
                    Dim label_Agent_Name As New Label
                    With label_Agent_Name
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.95em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        ' Label text is written without encoding, so the report's free-text fields
                        ' go through HtmlEncode; a value containing < appears as a character, not
                        ' as a tag.
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_Row(index).m_AgentName)
                    End With
                    cell_gridHeader00.Controls.Add(label_Agent_Name)
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''                Rampart Count Row                                                 ''
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create empty cell to expand the row to the size of the container
                    Dim cell_gridHeader01 As New TableCell
                    With cell_gridHeader01
                        .Style.Add(HtmlTextWriterStyle.Width, "10%")
                        .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                    End With
                    'Add Cell
                    row_GridHeader00.Controls.Add(cell_gridHeader01)
                    'Populate Cell
                    Dim index_Count As New Label
                    With index_Count
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.95em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        ' Count, date, time and frequency are assigned as they are, without
                        ' HtmlEncode, unlike the name, type, country, SIPA and notes fields.
                        .Text = Rampart_Report_Row(index).m_Count
                    End With
                    cell_gridHeader01.Controls.Add(index_Count)
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''                Create SUB GRID - DATA ROW 01 and ROW 2                                         ''
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create Second Row for the Sub Grid
                    Dim row_GridHeader01 As New TableRow
                    gridHeader_GridContainer.Controls.Add(row_GridHeader01)
                    'Create Cell for the Sub Grid
                    Dim cell_GridHeader_SubGrid As New TableCell
                    With cell_GridHeader_SubGrid
                        ' Spans the name and count columns so the nested detail table can use the
                        ' full width.
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                        .Style.Add(HtmlTextWriterStyle.Margin, "0px auto;")
                        .VerticalAlign = VerticalAlign.Top
                    End With
                    row_GridHeader01.Controls.Add(cell_GridHeader_SubGrid)
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''                Create SUB Data Grid - Data ROW        ''
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    gridHeader_Data = New Table
                    With gridHeader_Data
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    cell_GridHeader_SubGrid.Controls.Add(gridHeader_Data)
                    'Create TWO Data ROWS for Data Grid
                    '===================================
                    'Create First Row for Data Fields
                    Dim row_GridData00 As New TableRow
                    gridHeader_Data.Controls.Add(row_GridData00)
                    'Create data CELL Date and Time
                    Dim cell_gridData00 As New TableCell
                    With cell_gridData00
                        ' Detail widths are 25%, 25% and 60% on the first row and 25%, 15% and 60%
                        ' on the second.
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.Height, "18px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                    End With
                    row_GridData00.Controls.Add(cell_gridData00)
                    Dim label_Date_Time As New Label
                    'Create the Label Data for Date and Time
                    With label_Date_Time
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Date and time are shown as one string with a bar between them.
                        .Text = Rampart_Report_Row(index).m_Date & " | " & _
                                Rampart_Report_Row(index).m_Time
                    End With 'label_Date_Time
                    'Add Lable to Cell
                    cell_gridData00.Controls.Add(label_Date_Time)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create data CELL for Frequency
                    Dim cell_gridData01 As New TableCell
                    With cell_gridData01
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.Height, "18px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                    End With
                    row_GridData00.Controls.Add(cell_gridData01)
                    Dim label_Frequency As New Label
                    'Create the Label Data for Frequency
                    With label_Frequency
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = Rampart_Report_Row(index).m_Frequency
                    End With 'Label_Frequency
                    'Add Lable to Cell
                    cell_gridData01.Controls.Add(label_Frequency)

                    'Create data CELL for Type
                    Dim cell_gridData02 As New TableCell
                    With cell_gridData02
                        .Style.Add(HtmlTextWriterStyle.Width, "60%")
                        .Style.Add(HtmlTextWriterStyle.Height, "16px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                    End With
                    row_GridData00.Controls.Add(cell_gridData02)
                    Dim label_Type As New Label
                    'Create the Label Data for Type
                    With label_Type
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_Row(index).m_Type)
                    End With 'label_Type
                    'Add Lable to Cell
                    cell_gridData02.Controls.Add(label_Type)

                    'Create Second ROW for Data Fields
                    '==================================
                    Dim row_GridData01 As New TableRow
                    gridHeader_Data.Controls.Add(row_GridData01)
                    'Create data CELL for Country of origin
                    Dim cell_gridData03 As New TableCell
                    With cell_gridData03
                        .Style.Add(HtmlTextWriterStyle.Width, "25%")
                        .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                        .VerticalAlign = VerticalAlign.Top
                    End With
                    row_GridData01.Controls.Add(cell_gridData03)
                    Dim label_Country As New Label
                    'Create the Label Data for the Country
                    With label_Country
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_Row(index).m_Country)
                    End With 'label_Country
                    'Add Lable to Cell
                    cell_gridData03.Controls.Add(label_Country)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create data CELL for HyperLink_SIPA
                    Dim cell_gridData04 As New TableCell
                    With cell_gridData04
                        .Style.Add(HtmlTextWriterStyle.Width, "15%")
                        .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "1px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                        .VerticalAlign = VerticalAlign.Top
                    End With
                    row_GridData01.Controls.Add(cell_gridData04)
                    Dim label_HyperLink_SIPA As New Label
                    'Create the Label Data for the HyperLink_SIPA
                    With label_HyperLink_SIPA
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Parentheses are added after encoding, so they stay literal and only the
                        ' SIPA value itself is escaped.
                        .Text = "(" & HttpUtility.HtmlEncode(Rampart_Report_Row(index).m_SIPA) & ")"
                    End With 'label_HyperLink_SIPA
                    'Add Lable to Cell
                    cell_gridData04.Controls.Add(label_HyperLink_SIPA)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Create data CELL for Notes
                    Dim cell_gridData05 As New TableCell
                    With cell_gridData05
                        .Style.Add(HtmlTextWriterStyle.Width, "60%")
                        .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                        .VerticalAlign = VerticalAlign.Top
                    End With
                    row_GridData01.Controls.Add(cell_gridData05)
                    Dim label_Notes As New Label
                    'Create the Label Data for the Notes
                    With label_Notes
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_Row(index).m_Notes)
                    End With 'label_Notes
                    'Add Lable to Cell
                    cell_gridData05.Controls.Add(label_Notes)

                Next index
            End If 'Is Postback - Login Redirect

        End Sub 'generate_HKB_Report_Rampart_ByName
        ''' <summary>
        ''' Builds the blacklist report shell the same way as the attack report: an 800px vertically
        ''' scrolling panel, a title row with help icon, and a row holding
        ''' panel_RampartReport_Blacklist_Report_Container for generate_HKB_Report_Rampart_Blacklist
        ''' to fill. Its header has one full-width cell instead of the two columns used by the other
        ''' reports.
        ''' </summary>
        Private Sub module_HKB_Report_Rampart_Blacklist()

            'Get the Page And Script handle
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType

            'Create Blacklist Report Container
            Me.panel_RampartReport_Blacklist = New Panel
            With Me.panel_RampartReport_Blacklist
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = ScrollBars.Vertical
                .Visible = True 'Default to on
            End With
            td_HKB_Report_Container_Data_Container.Controls.Add(Me.panel_RampartReport_Blacklist)

            'Create TABLE
            Dim table_Rampart_Container As New Table
            'define the TABLE
            With table_Rampart_Container
                .CssClass = Me.CssClass
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Me.Background_Color)
                .Attributes.Add("border", "0")
            End With
            'Add the table to the panel_RampartReport_Blacklist
            Me.panel_RampartReport_Blacklist.Controls.Add(table_Rampart_Container)

            'Create ROW BlackList Header
            Dim row_Header As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_Header)
            'Build the Table Header Cells IP Address
            Dim cell_Rampart_Blacklist_Report_Header_Name As New TableCell
            With cell_Rampart_Blacklist_Report_Header_Name
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            'add Cell to row
            row_Header.Controls.Add(cell_Rampart_Blacklist_Report_Header_Name)
            'Create the Label
            Dim label_Rampart_Blacklist_Report_Header_PageName As New Label
            With label_Rampart_Blacklist_Report_Header_PageName
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Crawler Blacklist - These are the list of bots that are being blocked"
            End With
            'Add to the table cell(s)
            cell_Rampart_Blacklist_Report_Header_Name.Controls.Add(label_Rampart_Blacklist_Report_Header_PageName)
            'Create and add the help file button
            Dim help_Rampart_Blacklist_Report As New Image
            With help_Rampart_Blacklist_Report
                .ID = Me.ID & "_Rampart_Report_Blacklist_HelpIcon"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            cell_Rampart_Blacklist_Report_Header_Name.Controls.Add(help_Rampart_Blacklist_Report)

            'Create the Report Blacklist Row
            Dim row_Header2 As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(row_Header2)
            'Build the Table Header Cells BlackList Report Header
            Dim cell_Rampart_Blacklist_Report_Header3 As New TableCell
            With cell_Rampart_Blacklist_Report_Header3
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px, auto;")
                .VerticalAlign = VerticalAlign.Top
            End With
            row_Header2.Controls.Add(cell_Rampart_Blacklist_Report_Header3)
            'Add the Panel that will be populated with the actual Rampart Report
            Me.panel_RampartReport_Blacklist_Report_Container = New Panel
            With Me.panel_RampartReport_Blacklist_Report_Container
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px, auto;")
            End With
            cell_Rampart_Blacklist_Report_Header3.Controls.Add(Me.panel_RampartReport_Blacklist_Report_Container)

        End Sub 'module_HKB_Report_Rampart_Blacklist
        ''' <summary>
        ''' Fills the blacklist container with one single-row 625px table per record: country, agent
        ''' name and type, each HTML-encoded. It has no postback check, which lets OnLoad call it on
        ''' the first load as well as the button handler on async postbacks.
        ''' </summary>
        Private Sub generate_HKB_Report_Rampart_Blacklist()

            ' Background for the row about to be built; it is changed after each row, so the first
            ' row uses the black set here.
            Dim backgroundColor As String = "rgb(0,0,0)"
            Dim XML_Read_Flag As Integer 'Catch all error
            'set the Rampart_Report_Directory
            Dim hkb_Rampart_ReportHandle As New HKB_Rampart_Report_Blacklist
            'Pass In BY_REF the RankByName
            Dim arraySize As Integer = hkb_Rampart_ReportHandle.get_Report_Count()
            ' The array has arraySize + 1 slots, indexes 0 to arraySize; the loop reads only the
            ' first arraySize of them.
            Dim Rampart_Report_SortByDate(arraySize) As structure_Rampart_Report_Blacklist
            'Go get the Data
            XML_Read_Flag = hkb_Rampart_ReportHandle.create_Rampart_Blacklist_Report(Rampart_Report_SortByDate, arraySize)

            ' With arraySize 0 no rows are added and only the report title shows.
            For index = 0 To arraySize - 1
                'Create Container for the report row
                Dim gridHeader_Container As Table

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''                BlackList Report                    ''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                gridHeader_Container = New Table
                With gridHeader_Container
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                panel_RampartReport_Blacklist_Report_Container.Controls.Add(gridHeader_Container)
                'Create TOP ROW for Container Table
                Dim row_gridHeader As New TableRow
                gridHeader_Container.Controls.Add(row_gridHeader)
                'Create empty cell to expand the row to the size of the container
                Dim cell_gridHeader As New TableCell
                With cell_gridHeader
                    ' Column widths of 8%, 60% and 32% add up to the full 625px row.
                    .Style.Add(HtmlTextWriterStyle.Width, "8%")
                    .Style.Add(HtmlTextWriterStyle.Height, "36px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingTop, "4px")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                    .VerticalAlign = VerticalAlign.Middle
                End With
                'Add Cell To first ROW
                row_gridHeader.Controls.Add(cell_gridHeader)
                'populate cell with data
                'Create the Label for the Country
                Dim label_rampart_blacklist_report_RowNumber As New Label
                With label_rampart_blacklist_report_RowNumber
                    .CssClass = Me.CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = HttpUtility.HtmlEncode(Rampart_Report_SortByDate(index).m_Country)
                End With 'label_rampart_blacklist_report_RowNumber
                'Add Lable to Cell
                cell_gridHeader.Controls.Add(label_rampart_blacklist_report_RowNumber)

                ''''''''''''''''''''''''''''''''''''''''''''''''''''
                'Create empty cell to expand the row to the size of the container
                Dim cell_gridHeader01 As New TableCell
                With cell_gridHeader01
                    .Style.Add(HtmlTextWriterStyle.Width, "60%")
                    .Style.Add(HtmlTextWriterStyle.Height, "36px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingTop, "4px")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                    .VerticalAlign = VerticalAlign.Top
                End With
                'Add Cell To first ROW
                row_gridHeader.Controls.Add(cell_gridHeader01)
                'Create the Agent Name within the empty CELL
                'populate cell with data
                Dim label_rampart_blacklist_report_agentName As New Label
                With label_rampart_blacklist_report_agentName
                    .CssClass = Me.CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Text = HttpUtility.HtmlEncode(Rampart_Report_SortByDate(index).m_AgentName)
                End With 'label_rampart_blacklist_report_agentName
                'Add Label to Cell
                cell_gridHeader01.Controls.Add(label_rampart_blacklist_report_agentName)

                Dim cell_gridHeader02 As New TableCell
                With cell_gridHeader02
                    .Style.Add(HtmlTextWriterStyle.Width, "32%")
                    .Style.Add(HtmlTextWriterStyle.Height, "36px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingTop, "4px")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "1px;")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                    .VerticalAlign = VerticalAlign.Top
                End With 'cell_gridHeader02
                'Add Cell To first ROW
                row_gridHeader.Controls.Add(cell_gridHeader02)
                'Create the Type within the empty CELL
                'populate cell with data
                Dim label_rampart_blacklist_report_Type As New Label
                With label_rampart_blacklist_report_Type
                    .CssClass = Me.CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Text = HttpUtility.HtmlEncode(Rampart_Report_SortByDate(index).m_Type)
                End With 'label_rampart_blacklist_report_Type
                'Add Label to Cell
                cell_gridHeader02.Controls.Add(label_rampart_blacklist_report_Type)

                'Change the Color for the Backgound
                If ((index Mod 2) = 0) Then
                    ' Chooses the color for the next row. After row 0 (even) gray is chosen for
                    ' row 1, after row 1 black for row 2, so rows 0, 2, 4 are black and rows 1, 3,
                    ' 5 gray.
                    backgroundColor = "rgb(50,50,50)"
                Else
                    backgroundColor = "rgb(0,0,0)"
                End If

            Next index

        End Sub 'generate_HKB_Report_Rampart_Blacklist
        ''' <summary>
        ''' Builds the journal report shell: an 800px scrolling panel, a header row with the title,
        ''' a help icon and a Day caption, and a spanning row holding
        ''' panel_RampartReport_Journel_Report_Container. generate_HKB_Report_Rampart_Journel_7Day
        ''' adds one collapsible group per run of same-weekday records into that container.
        ''' </summary>
        Private Sub module_HKB_Report_Rampart_Journel_7Day()

            'Get GETS and Ref
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType
            Dim currentWebsite As String = System.Web.HttpContext.Current.Request.Url.Host.ToLower

            'CreateTABLE (Start Header Dom and Proporties)
            Dim dateToday As DateTime = CDate(DateTime.Now.ToString("yyyy-MM-dd"))

            'Create Panel for JavaScriptInsert
            Me.panel_RampartReport_Journel = New Panel
            With Me.panel_RampartReport_Journel
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                .ScrollBars = ScrollBars.Vertical
                .Visible = True
            End With
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_RampartReport_Journel)

            'Create TABLE
            Dim table_Rampart_Container As New Table
            'define the TABLE
            With table_Rampart_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Me.Background_Color)
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With
            'Add the table to the html Rampart_Header div
            Me.panel_RampartReport_Journel.Controls.Add(table_Rampart_Container)
            ''''''''''''''''''''''''''''''''''''''
            'Create ROW Title and Directions   |
            ''''''''''''''''''''''''''''''''''''''
            Dim table_RampartJournel_ReportHeader_Container As New TableRow
            'Add the row to the table
            table_Rampart_Container.Controls.Add(table_RampartJournel_ReportHeader_Container)
            'Build the Table Header HEADER Container (Left Container)
            Dim cell_Rampart_JournelReport_Header_Left As New TableCell
            With cell_Rampart_JournelReport_Header_Left
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .VerticalAlign = VerticalAlign.Middle
            End With
            table_RampartJournel_ReportHeader_Container.Controls.Add(cell_Rampart_JournelReport_Header_Left)
            'Create the Label
            Dim label_Rampart_Journel_Report_Header_Field As New Label
            With label_Rampart_Journel_Report_Header_Field
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "7 Day Rampart Journal Report "
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            End With
            'Add to the table cell(s)
            cell_Rampart_JournelReport_Header_Left.Controls.Add(label_Rampart_Journel_Report_Header_Field)
            'create and add the help file button
            Dim imageButton_Rampart_Journel_Report_Header_Help As New Image
            With imageButton_Rampart_Journel_Report_Header_Help
                .ID = Me.ID & "_Rampart_Report_Journel_7Day_HelpIcon"
                .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With
            cell_Rampart_JournelReport_Header_Left.Controls.Add(imageButton_Rampart_Journel_Report_Header_Help)

            'Create the Table Header HEADER Container (Right Container)
            Dim cell_Rampart_JournelReport_Header_Right As New TableCell
            With cell_Rampart_JournelReport_Header_Right
                ' The Day caption is set through the cell's own Text, with the same dark header
                ' background as the title cell.
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Height, "26px")
                .Style.Add(HtmlTextWriterStyle.Width, "10%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#2C2C2C")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .VerticalAlign = VerticalAlign.Middle
                .Text = "Day"
            End With
            table_RampartJournel_ReportHeader_Container.Controls.Add(cell_Rampart_JournelReport_Header_Right)
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'Create the MainPanel Panel Container of Joy
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'Create the Row for the Masterpanel
            Dim trow_Rampart_JournelReport_MainPanel As New TableRow
            table_Rampart_Container.Controls.Add(trow_Rampart_JournelReport_MainPanel)
            'Create Cell for the Masterpanel
            Dim tcell_Rampart_JournelReport_MainPanel As New TableCell
            With tcell_Rampart_JournelReport_MainPanel
                ' Spans the two header cells so the day groups can use the full 625px width.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px, auto;")
                .VerticalAlign = VerticalAlign.Top
            End With
            trow_Rampart_JournelReport_MainPanel.Controls.Add(tcell_Rampart_JournelReport_MainPanel)
            'Create the content of the TCell
            Me.panel_RampartReport_Journel_Report_Container = New Panel
            With Me.panel_RampartReport_Journel_Report_Container
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px, auto;")
            End With
            tcell_Rampart_JournelReport_MainPanel.Controls.Add(Me.panel_RampartReport_Journel_Report_Container)

        End Sub 'module_HKB_Report_Rampart_Journel_7Day
        ''' <summary>
        ''' Fills the journal on postbacks only. Records from HKB_Rampart_Report_Journel_7Day are
        ''' walked in array order. A new group (header bar, thin footer row and a hidden entry
        ''' panel) starts whenever a record's weekday differs from the previous record's, and each
        ''' record then adds a two-row entry table to the newest group's panel, so same-day records
        ''' must arrive next to each other.
        ''' </summary>
        Private Sub generate_HKB_Report_Rampart_Journel_7Day()
            'Check for Login Redirect
            If (Me.Page.IsPostBack) Then

                'Begin Declaration
                Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript

                'Get The Vars for this declare Level
                Dim currentWebsite As String = System.Web.HttpContext.Current.Request.Url.Host.ToLower
                ' Formatting to yyyy-MM-dd and parsing back with CDate drops the time of day, so a
                ' call at 15:40 yields the same day at 00:00.
                Dim dateToday As DateTime = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
                Dim XML_Read_Flag As Integer 'Catch all error
                ' Even-index entries get the dark gray and odd-index entries black, by the
                ' record's index in the whole array, not its position within its day.
                Dim backgroundColor01 As String = "rgb(44,44,44)"
                Dim backgroundColor02 As String = "rgb(0,0,0)"
                Dim DayOfWeek As String = Nothing
                Dim DayInteger As Integer = 0
                ' Starts at -1, which no weekday value equals, so the first record always opens a
                ' group and the group panel variable is set before any entry uses it.
                Dim LastDayInteger As Integer = -1
                ' The entry panel of the group being filled; every entry table goes into whichever
                ' panel was created last.
                Dim panel_RampartReport_Journel_Container As Panel = Nothing
                Dim WebControl_Type As Type = Me.GetType

                'Create Data Container for the Report
                Dim arraySize As Integer
                '<CREATE RESPONSE DATA ARRAY > (hkb_JournelReportData)
                Dim hkb_JournelReportRequest As New HKB_Rampart_Report_Journel_7Day
                'Pass In BY_REF the RankByName
                arraySize = hkb_JournelReportRequest.get_Report_Count()
                ' As in the other reports, the array has arraySize + 1 slots and the loop reads
                ' the first arraySize.
                Dim Rampart_Report_7Day(arraySize) As structure_Rampart_Report_Journel_7Day
                'Go get the Data
                XML_Read_Flag = hkb_JournelReportRequest.create_Rampart_Journel_Report_7Day(Rampart_Report_7Day, arraySize)
                '<PROCESS RESPONSE> ( Arraysize)
                For index = 0 To arraySize - 1

                    'DayOfWeekChanged?
                    DayInteger = CInt(Rampart_Report_7Day(index).m_Date.DayOfWeek)

                    ' DateTime.DayOfWeek runs from 0 for Sunday to 6 for Saturday, so all seven
                    ' values have a Case and DayOfWeek is always set. The names are fixed English
                    ' words and do not follow the Localization setting.
                    Select Case DayInteger
                        Case 0
                            DayOfWeek = "Sunday"
                            Exit Select

                        Case 1
                            DayOfWeek = "Monday"
                            Exit Select

                        Case 2
                            DayOfWeek = "Tuesday"
                            Exit Select

                        Case 3
                            DayOfWeek = "Wednesday"
                            Exit Select

                        Case 4
                            DayOfWeek = "Thursday"
                            Exit Select

                        Case 5
                            DayOfWeek = "Friday"
                            Exit Select

                        Case 6
                            DayOfWeek = "Saturday"
                            Exit Select
                    End Select 'DayInteger

                    'Create Container for Main and Sub Grid
                    If (LastDayInteger <> DayInteger) Then
                        ' Only a change from the previous record counts, not whether the weekday
                        ' appeared earlier: weekdays 1, 1, 2, 1 in that order give three groups.
                        LastDayInteger = DayInteger

                        '###############################################
                        'Populate Journel Table with Date Header Values
                        '###############################################
                        Dim table_Date_Container_Div_Header As Table = New Table
                        With table_Date_Container_Div_Header
                            .CellSpacing = 0
                            .CellPadding = 0
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Attributes.Add("border", "0")
                        End With
                        '################################################
                        'Create the Date Header that slides open and Closed
                        '################################################
                        panel_RampartReport_Journel_Report_Container.Controls.Add(table_Date_Container_Div_Header)
                        'Create THREE ROW for InteractiveDateBar Container
                        Dim row_Rampart_JournelReport_DataHeader_C As New TableRow
                        table_Date_Container_Div_Header.Controls.Add(row_Rampart_JournelReport_DataHeader_C)

                        'Add Container for DayOfWeek and Date to Header Table
                        Dim cell_RampartJournelReport_DataHeader_LeftContainer As New TableCell
                        With cell_RampartJournelReport_DataHeader_LeftContainer
                            ' Group ids use the index of the group's first record, so a group
                            ' starting at record 5 gets the suffix _5; each record index opens at
                            ' most one group, which keeps these ids distinct.
                            .Attributes.Add("id", "td_RampartReport_Journel_Folder_Header_Left_" & index.ToString)
                            .Style.Add(HtmlTextWriterStyle.Width, "80%")
                            .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                        End With
                        row_Rampart_JournelReport_DataHeader_C.Controls.Add(cell_RampartJournelReport_DataHeader_LeftContainer)
                        'Add LittleLadies Content to cellContainer
                        ' Create the DayOfWeek and "X" date
                        Dim label_DayOfWeek_With_Date As New Label
                        With label_DayOfWeek_With_Date
                            ' Server ID for the day label, also suffixed with the index of the
                            ' group's first record.
                            .ID = Me.ID & "_lbl_RampartReport_Journel_FolderName_7Day_Field_" & index.ToString
                            .CssClass = Me.CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                            ' MMMM dd, yyyy gives the full month name, a two-digit day and a
                            ' four-digit year, after the weekday and a dash; the month name
                            ' follows the current culture.
                            .Text = DayOfWeek & " - " & Rampart_Report_7Day(index).m_Date.ToString("MMMM dd, yyyy")
                            ' The onclick passes the group panel id, the slider label id and the
                            ' index to expand_RR_JOURNEL_7DAY_FolderContainer. Both id strings
                            ' must match, character for character, the ids given to the entry
                            ' panel and the slider label below.
                            .Attributes.Add("onclick", "expand_RR_JOURNEL_7DAY_FolderContainer('_panel_RampartReport_Journel_Folder_Container_" & index.ToString & "', '_lbl_RampartReport_Journel_Slider_Field_" & index.ToString & "', " & index.ToString & ");")
                            .ToolTip = "Click to show or hide these records"
                        End With 'label_DayOfWeek_With_Date
                        'Add control(s) to cells
                        cell_RampartJournelReport_DataHeader_LeftContainer.Controls.Add(label_DayOfWeek_With_Date)

                        'Add Container for InteractiveDateBar to Header Table
                        Dim cell_RampartJournelReport_DataHeader_rightContainer As New TableCell
                        With cell_RampartJournelReport_DataHeader_rightContainer
                            .Attributes.Add("id", "td_RampartReport_Journel_Folder_Header_Right_" & index.ToString)
                            .Style.Add(HtmlTextWriterStyle.Width, "20%")
                            .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                        End With
                        row_Rampart_JournelReport_DataHeader_C.Controls.Add(cell_RampartJournelReport_DataHeader_rightContainer)
                        'Create the InteractiveDateBar Label
                        Dim Label_InteractiveDateBar As New Label
                        With Label_InteractiveDateBar
                            ' Set through Attributes so the id stays exactly as built, matching
                            ' the second string the onclick calls pass.
                            .Attributes.Add("id", "_lbl_RampartReport_Journel_Slider_Field_" & index.ToString)
                            .CssClass = "_expandText"
                            .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                            .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            .Text = "Open"
                        End With
                        'Add label to Cell
                        cell_RampartJournelReport_DataHeader_rightContainer.Controls.Add(Label_InteractiveDateBar)

                        'Add the INterACTIVE DAte bAR button image
                        Dim image_InteractiveDateBarButton As New Image
                        With image_InteractiveDateBarButton
                            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                            ' The slide_Down image is a second click target with the same onclick
                            ' as the day label.
                            .ImageUrl = page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.slide_Down.png")
                            .Attributes.Add("onclick", "expand_RR_JOURNEL_7DAY_FolderContainer('_panel_RampartReport_Journel_Folder_Container_" & index.ToString & "', '_lbl_RampartReport_Journel_Slider_Field_" & index.ToString & "', " & index.ToString & ");")
                            .ToolTip = "Click to show or hide these records"
                        End With
                        ' Add
                        cell_RampartJournelReport_DataHeader_rightContainer.Controls.Add(image_InteractiveDateBarButton)

                        'Create a Header Footer Row to end this grouping
                        Dim row_DayOfWeekHeader_Footer As New TableRow
                        table_Date_Container_Div_Header.Controls.Add(row_DayOfWeekHeader_Footer)
                        'Create a CELL for row
                        Dim cell_DayOfWeekHeader_Footer As New TableCell
                        With cell_DayOfWeekHeader_Footer
                            .ColumnSpan = 3
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                        End With 'cell_DayOfWeekHeader_Footer
                        row_DayOfWeekHeader_Footer.Controls.Add(cell_DayOfWeekHeader_Footer)

                        'Create a ROW for Data Container
                        Dim row_Rampart_Journel_Report_Data_Container As New TableRow
                        table_Date_Container_Div_Header.Controls.Add(row_Rampart_Journel_Report_Data_Container)
                        'Create a CELL for row
                        Dim cell_Rampart_Journel_Report_Data_Container As New TableCell
                        With cell_Rampart_Journel_Report_Data_Container
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                            .VerticalAlign = VerticalAlign.Top
                        End With 'cell_Rampart_Journel_Report_Data_Container
                        row_Rampart_Journel_Report_Data_Container.Controls.Add(cell_Rampart_Journel_Report_Data_Container)

                        'Create (and add) the Container for the Daily Journel of Events
                        '###############################################################
                        'The div that contains the Journel of Events
                        '###############################################################
                        panel_RampartReport_Journel_Container = New Panel
                        With panel_RampartReport_Journel_Container
                            ' This id must equal the first argument of the onclick calls above;
                            ' display none makes every day group start collapsed until it is
                            ' clicked.
                            .Attributes.Add("id", "_panel_RampartReport_Journel_Folder_Container_" & index.ToString)
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Style.Add(HtmlTextWriterStyle.Display, "none")
                            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                        End With
                        cell_Rampart_Journel_Report_Data_Container.Controls.Add(panel_RampartReport_Journel_Container)
                        '###############################################################
                        'The div that populates the Journel Entries - NOTE: ASYNC
                        'POSTBACK POPULATES the report on top of the daily divs
                        '###############################################################
                    End If 'LastDayInteger <> DayInteger

                    '###############################################
                    'Populate Journel Table with Data inside  Container
                    '###############################################
                    Dim reportTable As Table = New Table
                    ' One small table per record, appended to the current group's panel rather
                    ' than to the report container.
                    With reportTable
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")
                    End With
                    '################################################
                    'Draw the Entry Table inside the container
                    '################################################
                    panel_RampartReport_Journel_Container.Controls.Add(reportTable)
                    'Create the first ROW for the entry
                    Dim rowReportDate As New TableRow
                    reportTable.Controls.Add(rowReportDate)
                    'Create a Cell for reportName  
                    Dim reportTable_DateCell As New TableCell
                    With reportTable_DateCell
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        ' The even/odd choice is repeated in each cell of the entry, so all cells
                        ' of one entry share the same background.
                        If ((index Mod 2) = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor01)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor02)
                        End If 'index Mod
                    End With 'reportTable_cell
                    rowReportDate.Controls.Add(reportTable_DateCell)
                    'Create the Report Visitor Name within the empty CELL
                    Dim label_rampart_Journel_report_name As New Label
                    'populate cell with data
                    With label_rampart_Journel_report_name
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.90em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_7Day(index).m_AgentName)
                    End With 'label_rampart_Journel_report_name
                    'Add Label to Cell
                    reportTable_DateCell.Controls.Add(label_rampart_Journel_report_name)

                    'Create Second Cell or reportSource 
                    Dim reportTable_rowCell As New TableCell
                    With reportTable_rowCell
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                        If ((index Mod 2) = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor01)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor02)
                        End If 'index Mod
                    End With 'reportTable_cell
                    rowReportDate.Controls.Add(reportTable_rowCell)
                    'Create the Source IP as a HyperLink
                    Dim imageButton_SourceVisitorIP As New HyperLink
                    With imageButton_SourceVisitorIP
                        .CssClass = Me.CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        ' The address is HTML-encoded for the link text and URL-encoded for the
                        ' lookup query, so characters such as & or spaces are escaped in each
                        ' context.
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_7Day(index).m_SIPA)
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(Rampart_Report_7Day(index).m_SIPA)
                        .Target = "_Blank"
                    End With
                    'Add Lable to Cell
                    reportTable_rowCell.Controls.Add(imageButton_SourceVisitorIP)

                    'Create Second ROW for Country and TimeStamp
                    Dim rowReportCountry As New TableRow
                    reportTable.Controls.Add(rowReportCountry)
                    'Create the second CELL Datime Source
                    Dim reportTable_CountryCell As New TableCell
                    With reportTable_CountryCell
                        .Style.Add(HtmlTextWriterStyle.Width, "80%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px;")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                        ' Style.Add replaces an existing key, so the Black value set just above is
                        ' overwritten by the alternating color.
                        If ((index Mod 2) = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor01)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor02)
                        End If 'index Mod
                    End With 'reportTable_cell
                    rowReportCountry.Controls.Add(reportTable_CountryCell)
                    'Create the Report Visitor Source within the empty CELL
                    Dim label_rampart_Journel_report_Country As New Label
                    'populate cell with data
                    With label_rampart_Journel_report_Country
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Text = HttpUtility.HtmlEncode(Rampart_Report_7Day(index).m_Country)
                    End With 'label_rampart_Journel_report_Country
                    'Add Label to Cell
                    reportTable_CountryCell.Controls.Add(label_rampart_Journel_report_Country)

                    'Create the TimeStamp Label
                    Dim label_rampart_Journel_report_TimeStamp As New Label
                    'populate cell with data
                    With label_rampart_Journel_report_TimeStamp
                        .CssClass = Me.CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.85em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Date and time are shown in brackets after the country in the same cell.
                        .Text = " [ " & Rampart_Report_7Day(index).m_Date & " - " & Rampart_Report_7Day(index).m_Time & " ]"
                    End With
                    'Add Label to Cell
                    reportTable_CountryCell.Controls.Add(label_rampart_Journel_report_TimeStamp)

                    Dim reportTable_TimeStamp As New TableCell
                    With reportTable_TimeStamp
                        ' This third cell stays empty and only carries the entry's background
                        ' color.
                        .Style.Add(HtmlTextWriterStyle.Width, "90%")
                        .Style.Add(HtmlTextWriterStyle.Height, "26px;")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                        If ((index Mod 2) = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor01)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor02)
                        End If 'index Mod
                    End With 'reportTable_cell
                    rowReportCountry.Controls.Add(reportTable_TimeStamp)

                Next index
            End If 'Is Postback - Login Redirect
        End Sub 'generate_HKB_Report_Rampart_Journel_7Day
#End Region
#Region "Modal Popup Controls"
        ''' <summary>
        ''' Builds a 500x400 dialog that starts with display none and is added directly to this
        ''' control, outside the async panel: a 46px banner row and a 354px content row holding an
        ''' empty panel whose ID is Me.ID plus a suffix. This class neither shows the dialog nor
        ''' fills the content panel.
        ''' </summary>
        Private Sub module_Modal_Help()
            Dim page_One As System.Web.UI.ClientScriptManager = Me.Page.ClientScript
            Dim WebControl_Type As Type = Me.GetType
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '                  Modal_Popup Code Below                   ''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            'Create Help Dialog Container
            Dim panel_ModalHelp_Container As New Panel
            With panel_ModalHelp_Container
                .ID = Me.ID & "_panel_HKB_Rampart_Help_Container"
                .Style.Add(HtmlTextWriterStyle.Width, "500px")
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                .Style.Add("border", "solid 2px rgb(80,80,80)")
            End With
            Me.Controls.Add(panel_ModalHelp_Container)

            'Create Help Dialog Table
            Dim table_ModalHelp_Container As New Table
            With table_ModalHelp_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Attributes.Add("border", "0")
            End With
            panel_ModalHelp_Container.Controls.Add(table_ModalHelp_Container)

            'Create Content Modal Header
            Dim trow_ProfileSummaryHeader As New TableRow
            table_ModalHelp_Container.Controls.Add(trow_ProfileSummaryHeader)
            Dim tcell_ProfileSummaryHeader As New TableCell
            With tcell_ProfileSummaryHeader
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, page_One.GetWebResourceUrl(WebControl_Type, "HKB_Project.HKB_Rampart_Help_Banner.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "top left")
            End With
            trow_ProfileSummaryHeader.Controls.Add(tcell_ProfileSummaryHeader)

            'Create Content Modal Container
            Dim trow_ProfileContentContainer As New TableRow
            table_ModalHelp_Container.Controls.Add(trow_ProfileContentContainer)
            Dim tcell_ProfileContentContainer As New TableCell
            With tcell_ProfileContentContainer
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                ' The 46px banner row plus the 354px content row make up the dialog's 400px
                ' height.
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
                .VerticalAlign = VerticalAlign.Top
            End With
            trow_ProfileContentContainer.Controls.Add(tcell_ProfileContentContainer)

            'create the updatePanel spot
            Dim panel_HelpContent As New Panel
            With panel_HelpContent
                .ID = Me.ID & "_panel_HKB_Rampart_Help_Content"
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "354px")
            End With
            'Add the content Panel to the Cell
            tcell_ProfileContentContainer.Controls.Add(panel_HelpContent)

        End Sub 'module_Modal_Help
#End Region
#Region "Event Handlers"
        ''' <summary>
        ''' Login check on every request, and first-load setup. A missing HKB_Login session value,
        ''' or one equal to False, sends the browser to HKB_Login.aspx, which is resolved relative
        ''' to the current page's path. Response.Redirect ends the response, so nothing below runs
        ''' for those visitors. Postbacks skip the setup.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            ' Base OnLoad runs first, so Load handlers attached to this control fire before the
            ' checks below.
            MyBase.OnLoad(e)

            ' Only signed in users may view the report, on postbacks as well
            If HttpContext.Current.Session("HKB_Login") Is Nothing OrElse HttpContext.Current.Session("HKB_Login") = False Then
                HttpContext.Current.Response.Redirect("HKB_Login.aspx")
            End If

            ' First-load setup
            If (Not Page.IsPostBack) Then

                ' The login check above has passed, so the session is signed in.
                Dim HKB_Pass As String = CStr(System.Web.HttpContext.Current.Session("HKB_Q1"))
                ' Constructed for check_For_FilesAndFolders, whose Boolean result is stored in
                ' createReport; the instance is released right after.
                Dim rampartHKB As New HKB_Rampart_Class
                Dim createReport As Boolean = False
                createReport = rampartHKB.check_For_FilesAndFolders()
                rampartHKB = Nothing

                'DEFAULT GRAPH AND REPORT FOR RAMPART
                'Update the img_RampartGraph_AttackTime_Field.ImageUrl
                Dim drawGraph_Rampart As New HKB_Rampart_Graph_AttackTimes
                ' The routine receives Me.ID, and its return value becomes the graph image's URL,
                ' replacing the default path set in the graph module.
                img_RampartGraph_AttackTime_Field.ImageUrl = drawGraph_Rampart.Draw_Rampart_AttackTime_MultiSeries(Me.ID)
                drawGraph_Rampart = Nothing

                'Make only the Blacklist Report Panel Visible
                Me.panel_RampartGraph_AttackTime.Visible = True
                ' Only the blacklist report is shown on the first load, matching the generate call
                ' at the end of this block.
                Me.panel_RampartReport_Blacklist.Visible = True
                Me.panel_RampartReport_Attack.Visible = False
                Me.panel_RampartReport_Journel.Visible = False

                Dim newRampartHKB_Class As New HKB_Rampart_Class

                'Draw Summary Data in the Rampart Summary
                'GET Attack Rampart_Attack_Count
                Dim rampartAttackCount As Integer = 0
                rampartAttackCount = newRampartHKB_Class.Get_RampartAttack_Count
                ' The "#,##0" format groups thousands using the thread culture. For example, 0
                ' gives "0" and 1234 gives "1,234" under en-US.
                Me.lbl_HKB_Rampart_AttackCount.Text = String.Format("{0:#,##0}", rampartAttackCount)

                'Get last attackDate
                Dim lastAttackDate As String = Nothing
                ' The last-attack text is shown exactly as returned, with no further formatting.
                lastAttackDate = newRampartHKB_Class.get_Rampart_LastAttack_Date

                'Set Label lbl_HKB_Rampart_RecentAttackTime
                Me.lbl_HKB_Rampart_RecentAttackTime.Text = lastAttackDate
                newRampartHKB_Class = Nothing

                'GET the current website
                Dim currentWebsite As String = Nothing
                ' ToUpper shows the host in capitals, so a lowercase host name appears fully
                ' uppercase; Url.Host carries no port.
                currentWebsite = Me.Context.Request.Url.Host.ToUpper
                'Write the CurrentWebsite Domain name
                Me.lbl_HKB_Rampart_DomainName.Text = currentWebsite

                'Recruit the ReportGen 
                generate_HKB_Report_Rampart_Blacklist()

            End If 'Is PostBack
        End Sub 'OnLoad
        ''' <summary>
        ''' On a postback this handler blocks the request thread for 1000 ms and changes nothing on
        ''' the page.
        ''' </summary>
        Protected Sub ib_SE_Graph_PageLandings_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            If (Page.IsPostBack) Then

                'InsertSleep 1 Second
                Threading.Thread.Sleep(1000)


            End If 'Is PostBack
        End Sub 'ib_SE_Graph_PageLandings_Click
        ''' <summary>
        ''' Runs on the async postback from the graph button. It shows the graph panel and asks
        ''' HKB_Rampart_Graph_AttackTimes for a fresh image URL, which reaches the browser because
        ''' the UpdatePanel refreshes on every async postback.
        ''' </summary>
        Protected Sub ib_SE_Graph_AttackTime_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            If (Page.IsPostBack) Then

                'Update the panel_RampartGraph_AttackTime.Visible
                panel_RampartGraph_AttackTime.Visible = True

                'Update the img_RampartGraph_AttackTime_Field.ImageUrl
                Dim drawGraph_Rampart As New HKB_Rampart_Graph_AttackTimes
                img_RampartGraph_AttackTime_Field.ImageUrl = drawGraph_Rampart.Draw_Rampart_AttackTime_MultiSeries(Me.ID)
                drawGraph_Rampart = Nothing

            End If 'Is PostBack
        End Sub 'ib_SE_Graph_AttackTime_Click
        ''' <summary>
        ''' Shows only the blacklist panel and rebuilds its rows into the container OnInit has just
        ''' recreated empty. Visibility is set here on every click because OnInit creates all three
        ''' panels visible.
        ''' </summary>
        Protected Sub ib_SE_Report_Blacklist_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            If (Page.IsPostBack) Then

                'Update the Panel Visible
                Me.panel_RampartReport_Blacklist.Visible = True
                Me.panel_RampartReport_Attack.Visible = False
                Me.panel_RampartReport_Journel.Visible = False

                'Generate the Report
                generate_HKB_Report_Rampart_Blacklist()

            End If 'Is PostBack
        End Sub 'ib_SE_Report_Blacklist_Click
        ''' <summary>
        ''' Shows only the attack panel; generate_HKB_Report_Rampart_ByName adds its rows because
        ''' this is a postback.
        ''' </summary>
        Protected Sub ib_SE_Report_DirectAttacks_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            If (Page.IsPostBack) Then

                'Update the Panel Visible
                Me.panel_RampartReport_Blacklist.Visible = False
                Me.panel_RampartReport_Attack.Visible = True
                Me.panel_RampartReport_Journel.Visible = False

                'Generate The Report
                generate_HKB_Report_Rampart_ByName()

            End If 'Is PostBack
        End Sub 'ib_SE_Report_DirectAttacks_Click
        ''' <summary>
        ''' Shows only the journal panel and builds its day groups, all collapsed, into the empty
        ''' container.
        ''' </summary>
        Protected Sub ib_SE_Report_AttackJournel_7Day_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            If (Page.IsPostBack) Then

                'Update the Panel Visible
                Me.panel_RampartReport_Blacklist.Visible = False
                Me.panel_RampartReport_Attack.Visible = False
                Me.panel_RampartReport_Journel.Visible = True

                'Generate The Report
                generate_HKB_Report_Rampart_Journel_7Day()

            End If 'Is PostBack
        End Sub 'ib_SE_Report_AttackJournel_7Day_Click
        ''' <summary>
        ''' The signature matches XmlSerializer's UnknownNode event; the body ignores the node.
        ''' </summary>
        Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
            'BLANK Handler
        End Sub 'serializer_UnknownNode
        ''' <summary>
        ''' Matches the UnknownAttribute event signature; the attribute is read into a local and
        ''' otherwise ignored.
        ''' </summary>
        Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            Dim attr As XmlAttribute = e.Attr
        End Sub 'serializer_UnknownAttribute
#End Region

#Region "HKB_Rampart_Report Properties - Attributes"
#Region "Localization Properties"
        ''' <summary>
        ''' Tells the control which locale to use for programatic strings
        ''' </summary>
        ''' <value>Nothing</value>
        ''' <returns>English</returns>
        <Category("Program Localization"), _
        Bindable(True), _
        Localizable(True), _
        DefaultValue("English"), _
        RefreshProperties(RefreshProperties.Repaint)> _
        Property Localization() As _Localization
            Get
                ' An unset entry is Nothing, and CType turns Nothing into 0, so English is
                ' returned when nothing has been stored.
                Return CType(ViewState("Localization"), _Localization)
            End Get
            Set(ByVal value As _Localization)
                ViewState("Localization") = value
            End Set
        End Property
        <Category("Appearance"), _
        Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Description("This property does nothing")> _
        Property Text() As String
            Get
                ' CStr of a missing entry gives Nothing, which the getter maps to String.Empty.
                ' The page style properties below use the same pattern; the Modal_Progress_* ones
                ' return fixed values instead.
                Dim _text As String = CStr(ViewState("Text"))
                If _text Is Nothing Then
                    Return String.Empty
                Else
                    Return _text
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Text") = Value
            End Set
        End Property
#End Region
#Region " Page Style Attributes"
        <Bindable(True), _
        Localizable(True), _
        Category("Page Appearance"), _
        Description("CssStyle for regular text"), _
        DefaultValue("")> _
        Property CssStyle_Text() As String
            Get
                ' Class name applied to most captions, data labels and the tooltip paragraphs.
                Dim _cssStyle_Text As String = CStr(ViewState("CssStyle_Text"))
                If _cssStyle_Text Is Nothing Then
                    Return String.Empty
                Else
                    Return _cssStyle_Text
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_Text") = Value
            End Set
        End Property
        <Bindable(True), _
       Localizable(True), _
       Category("Page Appearance"), _
       Description("CssStyle for small text"), _
       DefaultValue("")> _
        Property CssStyle_MiniText() As String
            Get
                Dim _cssStyle_MiniText As String = CStr(ViewState("CssStyle_MiniText"))
                If _cssStyle_MiniText Is Nothing Then
                    Return String.Empty
                Else
                    Return _cssStyle_MiniText
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_MiniText") = Value
            End Set
        End Property
        <Bindable(True), _
        Localizable(True), _
        Category("Page Appearance"), _
        Description("CssStyle for labels with emphasis"), _
        DefaultValue("")> _
        Property CssStyle_LabelText() As String
            Get
                ' Used for section titles, the domain label and the header Count cell.
                Dim _cssStyle_LabelText As String = CStr(ViewState("CssStyle_LabelText"))
                If _cssStyle_LabelText Is Nothing Then
                    Return String.Empty
                Else
                    Return _cssStyle_LabelText
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_LabelText") = Value
            End Set
        End Property
        <Bindable(True), _
        Localizable(True), _
        Category("Page Appearance"), _
        Description("Font color for regular text"), _
        DefaultValue("")> _
        Property Text_FontColor() As String
            Get
                ' Color for captions and most label text in every section.
                Dim _text_FontColor As String = CStr(ViewState("Text_FontColor"))
                If _text_FontColor Is Nothing Then
                    Return String.Empty
                Else
                    Return _text_FontColor
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Text_FontColor") = Value
            End Set
        End Property
        <Bindable(True), _
         Localizable(True), _
         Category("Page Appearance"), _
         Description("font color for text that contains a value like a number"), _
         DefaultValue("")> _
        Property TextValue_FontColor() As String
            Get
                ' Color for figures: attack count, last attack date, frequency, country and the
                ' journal address links.
                Dim _textValue_FontColor As String = CStr(ViewState("TextValue_FontColor"))
                If _textValue_FontColor Is Nothing Then
                    Return String.Empty
                Else
                    Return _textValue_FontColor
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("TextValue_FontColor") = Value
            End Set
        End Property
        <Bindable(True), _
        Localizable(True), _
        Category("Page Appearance"), _
        Description("Set the Background Color of the control"), _
        DefaultValue("")> _
        Property Background_Color() As String
            Get
                ' Used as the CSS background-color of the graph and report tables, so it must be a
                ' CSS color string such as #000000, not a Color value.
                Dim _background_Color As String = CStr(ViewState("Background_Color"))
                If _background_Color Is Nothing Then
                    Return String.Empty
                Else
                    Return _background_Color
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Background_Color") = Value
            End Set
        End Property
        <Bindable(True), _
        Localizable(True), _
        Category("Page Appearance"), _
        Description("CssStyle for Page Links"), _
        DefaultValue("")> _
        Property CssStyle_PageLinks() As String
            Get
                ' Class for the journal day labels and the address links.
                Dim _cssStyle_PageLinks As String = CStr(ViewState("CssStyle_PageLinks"))
                If _cssStyle_PageLinks Is Nothing Then
                    Return String.Empty
                Else
                    Return _cssStyle_PageLinks
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_PageLinks") = Value
            End Set
        End Property
#End Region
#Region "Modal Progress Properties"
        <Bindable(True), _
            RefreshProperties(RefreshProperties.Repaint), _
            Localizable(True), _
            Category("Modal Progress Properties"), _
            DefaultValue("")> _
        Property Modal_Progress_FontColor() As String
            Get
                Dim _modal_Progress_FontColor As String = CStr(ViewState("Modal_Progress_FontColor"))
                If _modal_Progress_FontColor Is Nothing Then
                    ' When unset, the progress font color falls back to #C0C0C0 instead of an
                    ' empty string; all four Modal_Progress_* values are handed to the progress
                    ' template in OnInit.
                    Return "#C0C0C0"
                Else
                    Return _modal_Progress_FontColor
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_FontColor") = Value
            End Set
        End Property
        <Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), _
        Localizable(True), _
        Category("Modal Progress Properties"), _
        DefaultValue("")> _
        Property Modal_Progress_BGColor() As String
            Get
                Dim _modal_Progress_BGColor As String = CStr(ViewState("Modal_Progress_BGColor"))
                If _modal_Progress_BGColor Is Nothing Then
                    ' Falls back to #000000 when unset.
                    Return "#000000"
                Else
                    Return _modal_Progress_BGColor
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_BGColor") = Value
            End Set
        End Property
        <Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), _
        Localizable(True), _
        Category("Modal Progress Properties"), _
        DefaultValue("")> _
        Property Modal_Progress_BorderColor() As String
            Get
                Dim _modal_Progress_BorderColor As String = CStr(ViewState("Modal_Progress_BorderColor"))
                If _modal_Progress_BorderColor Is Nothing Then
                    ' Falls back to #404040 when unset.
                    Return "#404040"
                Else
                    Return _modal_Progress_BorderColor
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_BorderColor") = Value
            End Set
        End Property
        <Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint), _
        Localizable(True), _
        Category("Modal Progress Properties"), _
        DefaultValue("")> _
        Property Modal_Progress_ZIndex() As String
            Get
                Dim _modal_Progress_ZIndex As String = CStr(ViewState("Modal_Progress_ZIndex"))
                If _modal_Progress_ZIndex Is Nothing Then
                    ' Kept as a string; when unset it returns 101010, above the tooltip's z-index
                    ' of 1000.
                    Return "101010"
                Else
                    Return _modal_Progress_ZIndex
                End If
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_ZIndex") = Value
            End Set
        End Property
#End Region
#End Region

    End Class 'HKB_Rampart_Report
End Namespace
