Imports System.Linq
Imports System.Web.UI

Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.UI.DataVisualization.Charting
Imports System.Web.UI.HtmlControls

Imports System.IO
Imports System.Globalization
Imports System.Resources
Imports System.Reflection

Namespace HKB_Project.cyneVik
''' <summary>
''' Server control that assembles a keyword dashboard entirely in code. OnInit rebuilds the full
''' control tree on every request: a title bar, a menu, a graph area, two report shells and a hidden
''' help panel, all but the help panel inside one UpdatePanel. OnLoad sends the user to the login
''' page when the session login flag is missing or False, and on a first request it fills the raw
''' keyword report. The two report image buttons then toggle panel visibility and fill the chosen
''' report on postback.
''' </summary>
<DefaultProperty("Text"), ToolboxData("<{0}:HKB_Keyword_Control runat=server></{0}:HKB_Keyword_Control>")> _
Public Class HKB_Keyword_Report
    Inherits System.Web.UI.WebControls.WebControl
    'Localization Features

    Public Enum _Localization
        ''' <summary>
        ''' The numeric values matter: an unset Localization property casts Nothing to 0, so English
        ''' is what OnInit sees when no value was given.
        ''' </summary>
        English = 0
        ''' <summary>
        ''' Value 1 makes OnInit load the labels_fr resource set with culture fr-CA.
        ''' </summary>
        Française = 1
        ''' <summary>
        ''' Value 2 makes OnInit load the labels_es resource set with culture es-MX.
        ''' </summary>
        Español = 2
    End Enum
    ' code to hook to the Resource file.
    Private rm As ResourceManager
    ''' <summary>
    ''' Culture paired with rm; both are assigned together in the Select Case in OnInit, one pair
    ''' for each enum value.
    ''' </summary>
    Private ci As CultureInfo

    ''' <summary>
    ''' Read during OnInit, before postback view state is restored, so only a value set in markup or
    ''' before Init affects which resources are loaded.
    ''' </summary>
    <Bindable(True), Category("Program Localization"), DefaultValue("English"), Localizable(True), RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Localization() As _Localization
        Get
            ' CType of a missing ViewState entry (Nothing) yields the enum's zero value, English,
            ' which matches the DefaultValue attribute.
            Return CType(ViewState("Localization"), _Localization)
        End Get
        Set(ByVal Value As _Localization)
            ViewState("Localization") = Value
        End Set
    End Property

    <Bindable(True), Category("Appearance"), DefaultValue(""), Localizable(True), Description("This property does nothing")> _
    Public Property Text() As String
        Get
            Dim s As String = CStr(ViewState("Text"))
            ' Every string property below follows this pattern: the value lives in ViewState under
            ' the property's own name, and Nothing is replaced by a fallback, here the empty
            ' string, so callers never get Nothing.
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("Text") = value
        End Set
    End Property

    ' Proper .Net Style CSS
    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for regular text")> _
    Public Property CssStyle_Text() As String
        Get
            ' Used as the CSS class of the status-panel text cells, the report heading labels and
            ' the 7-day detail cells.
            Dim s As String = CStr(ViewState("CssStyle_Text"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("CssStyle_Text") = value
        End Set
    End Property

    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for small text")> _
  Public Property CssStyle_MiniText() As String
        Get
            Dim s As String = CStr(ViewState("CssStyle_MiniText"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("CssStyle_MiniText") = value
        End Set
    End Property
    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for keyword text")> _
 Public Property CssStyle_Keyword_Field() As String
        Get
            Dim s As String = CStr(ViewState("CssStyle_Keyword_Field"))
            ' Unlike its neighbours this getter falls back to the class name HKB_Keyword_Field, so
            ' each keyword label in the raw report carries a class even when the page sets
            ' nothing.
            Return If(s Is Nothing, "HKB_Keyword_Field", s)
        End Get

        Set(ByVal value As String)
            ViewState("CssStyle_Keyword_Field") = value
        End Set
    End Property
    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for labels with emphasis")> _
    Public Property CssStyle_LabelText() As String
        Get
            ' Applied to the domain label, the bracket labels around each keyword and the "No
            ' records were found" message.
            Dim s As String = CStr(ViewState("CssStyle_LabelText"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("CssStyle_LabelText") = value
        End Set
    End Property

    ' Proper .Net Style FontColors
    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("Font color for regular text")> _
    Public Property Text_FontColor() As String
        Get
            ' Inserted as an inline CSS color on most text in the control; when unset, the empty
            ' string is what reaches Style.Add.
            Dim s As String = CStr(ViewState("Text_FontColor"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("Text_FontColor") = value
        End Set
    End Property

    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("font color for text that contains a value like a number")> _
    Public Property TextValue_FontColor() As String
        Get
            ' Only the value cells of the status panel use this color, which sets numbers apart
            ' from their captions.
            Dim s As String = CStr(ViewState("TextValue_FontColor"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("TextValue_FontColor") = value
        End Set
    End Property

    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("Set the Background Color of the control")> _
    Public Property Background_Color() As String
        Get
            ' Becomes the inline background color of both report heading tables.
            Dim s As String = CStr(ViewState("Background_Color"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("Background_Color") = value
        End Set
    End Property

    ' Proper .Net Style CSS
    <Bindable(True), Category("Page Appearance"), DefaultValue(""), Localizable(True), Description("CssStyle for Page Links")> _
            Public Property CssStyle_PageLinks() As String
        Get
            ' CSS class for the clickable folder titles and the page hyperlinks inside report
            ' folders.
            Dim s As String = CStr(ViewState("CssStyle_PageLinks"))
            Return If(s Is Nothing, [String].Empty, s)
        End Get

        Set(ByVal value As String)
            ViewState("CssStyle_PageLinks") = value
        End Set
    End Property


    Private MyLandingRawData() As Landing_Keyword_DataLanding_Record        ' contains a loaded XML data file.
    Private MyLandingJournel() As LandingJournelDataLandingJournel                   ' contains a loaded XML data file.

    ''' <summary>
    ''' Created first in OnInit; the module methods add AsyncPostBackTriggers to it, so it must
    ''' exist before module_HKB_Dashboard_Graphs and module_HKB_Dashboard_Reports run.
    ''' </summary>
    Private updatePanel_HKB_Container As UpdatePanel

    ''' <summary>
    ''' Parent of the menu, graph and report sections; every module method adds to it, so both
    ''' OnInit and RenderDesignMode assign a new Panel here before calling any module.
    ''' </summary>
    Private panelContainer As Panel
    ''' <summary>
    ''' Right-hand cell of the graph section, kept as a field so its content can be placed after the
    ''' section is built.
    ''' </summary>
    Private td_HKB_Graph_Container_Image_Container As TableCell
    ''' <summary>
    ''' Right-hand cell of the report section; both report panels are added to it, one above the
    ''' other, and visibility decides which shows.
    ''' </summary>
    Private td_HKB_Report_Container_Data_Container As TableCell

    ' The Following controls are common to all display modes.
    Private lbl_HKB_Keyword_DomainName As Label

    '  Landing Page Graphs
    Private img_LandingCount_LandingTime_Graph As Image

    ' 7 Day Report Controls
    Private panel_KWLJ_7Day_Report_Folder_Container As Panel

    ' Raw Data Reports
    Private panel_KWLJ_RawData_Report_Folder_Container As Panel          ' Folder
    ''' <summary>
    ''' Outer scrolling panel of the raw keyword report; OnLoad and the click handlers switch its
    ''' Visible flag against panel_KeywordJournel_7Day.
    ''' </summary>
    Private panel_KeywordStatistics_RawData As Panel                                ' Container for Landing Title Headings
    ''' <summary>
    ''' Cell into which generate_HKB_Report_Keyword_RawKeywords adds one folder table per record, or
    ''' the no-record table.
    ''' </summary>
    Private td_KWLJ_Report_RawData_Container As TableCell

    ''' <summary>
    ''' Outer scrolling panel of the 7-day report, the counterpart of
    ''' panel_KeywordStatistics_RawData.
    ''' </summary>
    Private panel_KeywordJournel_7Day As Panel                                      ' Container for Landing Title Headings
    ''' <summary>
    ''' Cell into which generate_HKB_Report_Keyword_Journel_7Day adds day folders, or the no-record
    ''' table.
    ''' </summary>
    Private td_KWLJ_7Day_Report_Container As TableCell


    ''' <summary>
    ''' With an HTTP context only RenderContents is called, skipping the wrapper tag that
    ''' WebControl.Render writes around it, so the control's own Width, CssClass and similar
    ''' attributes are not emitted; sizing comes from the inner panel. Without a context the
    ''' designer path builds and renders its own reduced tree.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        If Me.Context IsNot Nothing Then
            RenderContents(writer)
        Else
            RenderDesignMode(writer)
        End If
    End Sub


    ''' <summary>
    ''' Builds the tree in Init on every request, including postbacks, so the dynamically created
    ''' image buttons exist with the same IDs when ASP.NET dispatches their Click events later in
    ''' the page cycle.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ' Introduced logic to fix duplicate display issue
        ' seen first in Landing DropDown.
        Me.Controls.Clear()

        ' Each module method fetches its own ClientScriptManager and type the same way; the type
        ' ties every GetWebResourceUrl call to this assembly's embedded resources.
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptType As Type = Me.[GetType]()

        ' Handles Localizations
        Select Case (Localization)
            ' Localization must be resolved before the progress template is built below, because
            ' the template receives rm.
            Case _Localization.English
                ' ResourceManager loads the named resource set from this assembly lazily, so a
                ' missing or misnamed set fails only when a string is first requested, not here.
                rm = New ResourceManager("HKB_Project.labels_en", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("en-US")
                Exit Select
            Case _Localization.Française
                rm = New ResourceManager("HKB_Project.labels_fr", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("fr-CA")
                Exit Select
            Case _Localization.Español
                rm = New ResourceManager("HKB_Project.labels_es", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("es-MX")
                Exit Select
        End Select
        ' Each embedded script is registered at most once per page, keyed by file name, using a
        ' web resource URL so the files are served from the assembly rather than from disk.
        If Not cs.IsClientScriptIncludeRegistered(ScriptType, "jquery-1.8.2.min.js") Then
            cs.RegisterClientScriptInclude("jquery-1.8.2.min.js", cs.GetWebResourceUrl(ScriptType, "HKB_Project.jquery-1.8.2.min.js"))
        End If
        If Not cs.IsClientScriptIncludeRegistered(ScriptType, "jquery.keywords.js") Then
            cs.RegisterClientScriptInclude("jquery.keywords.js", cs.GetWebResourceUrl(ScriptType, "HKB_Project.jquery.keywords.js"))
        End If
        If Not cs.IsClientScriptIncludeRegistered(ScriptType, "jquery.simplemodal.js") Then
            cs.RegisterClientScriptInclude("jquery.simplemodal.js", cs.GetWebResourceUrl(ScriptType, "HKB_Project.jquery.simplemodal.js"))
        End If
        If Not cs.IsClientScriptIncludeRegistered(ScriptType, "jquery.colorswap.js") Then
            cs.RegisterClientScriptInclude("jquery.colorswap.js", cs.GetWebResourceUrl(ScriptType, "HKB_Project.jquery.colorswap.js"))
        End If

        ' Add HKB Stylesheet to page
        Dim linkStyle As New HtmlLink()
        ' The link has a fixed ID and an app-relative href; it is added to Page.Header, so the
        ' host page needs a head element with runat=server or the Add call fails on Nothing.
        With linkStyle
            .ID = "HKB_Style"
            .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
            .Attributes.Add("type", "text/css")
            .Attributes.Add("rel", "stylesheet")
        End With
        Me.Page.Header.Controls.Add(linkStyle)

        ' update panel control
        Dim ifd As New LiteralControl()
        ' Plain HTML comment emitted first in the control's output; it carries no behaviour.
        ifd.Text = "<!-- cyneVik HKB Project Keyword Dashboard V2013 for ASP.NET -->" & vbCrLf
        Me.Controls.Add(ifd)
        ' ID is prefixed with the control's ID so two instances on one page get distinct panels.
        ' ChildrenAsTriggers and UpdateMode Always make every async postback re-render the whole
        ' panel.
        updatePanel_HKB_Container = New UpdatePanel()
        With updatePanel_HKB_Container
            .ID = Me.ID + "updatePanel_HKB_Container"
            .ChildrenAsTriggers = True
            .UpdateMode = UpdatePanelUpdateMode.Always
        End With
        ' The UpdatePanel is the control's first real child; all dashboard content goes into its
        ' ContentTemplateContainer, while the help panel added later sits outside it.
        Me.Controls.Add(updatePanel_HKB_Container)

        ' update progress control
        Dim UpdateProgress As UpdateProgress = New UpdateProgress()
        ' The UpdateProgress is bound to the panel by ID and shows the custom template while an
        ' async postback is pending.
        With UpdateProgress
            .ID = Me.ID + "_UpdateProgress_Unified"
            .AssociatedUpdatePanelID = updatePanel_HKB_Container.ID
            ' The template receives the script manager and type for resource URLs, the four
            ' Modal_Progress_ property values read at this moment, and the resource manager chosen
            ' above.
            Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
            progressTemplate.cs = cs
            progressTemplate.rsType = ScriptType
            progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
            progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
            progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
            progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex
            progressTemplate.rm = rm
            Dim template As ITemplate = progressTemplate
            .ProgressTemplate = template
        End With
        Me.Controls.Add(UpdateProgress)

        ' base container
        panelContainer = New Panel()
        ' Width.ToString() turns the control's Unit into CSS text, so Width 850px gives "850px"
        ' here and in every section below; an unset Width gives an empty string.
        With panelContainer
            .ID = Me.ID + "_panel_HKB_Container"
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            ' Mirrors the control's own Visible flag onto the container.
            .Visible = Visible
        End With
        ' Placing the container inside the UpdatePanel means an async postback from any report
        ' button redraws the whole dashboard.
        updatePanel_HKB_Container.ContentTemplateContainer.Controls.Add(panelContainer)

        ' Create Table for page
        Dim tableTitle_Container As New Table()
        ' Title table spans the control's width and takes BackColor from the standard WebControl
        ' property.
        With tableTitle_Container
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .BackColor = BackColor
            .Attributes.Add("border", "0")
        End With
        panelContainer.Controls.Add(tableTitle_Container)

        Dim TableRowTitle As New TableRow()
        tableTitle_Container.Controls.Add(TableRowTitle)

        Dim tdTopCell As New TableCell()
        With tdTopCell
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.Height, "50px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
        End With
        TableRowTitle.Controls.Add(tdTopCell)

        ' HKB Page Title Bar Start  ==
        Dim _Title_Image_Hyperlink As New HyperLink()
        ' Title bar image is an embedded resource; clicking it navigates to the dashboard page at
        ' a fixed site-root path.
        With _Title_Image_Hyperlink
            .ImageUrl = cs.GetWebResourceUrl(ScriptType, "HKB_Project.HKB_Header_850x50.png")
            .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
            .ToolTip = "HKB Project Dashboard"
        End With
        tdTopCell.Controls.Add(_Title_Image_Hyperlink)
        ' HKB Page Title Bar End --

        module_HKB_MainMenu()
        ' The call order sets the vertical order on the page: menu, graph area, then reports. Both
        ' later modules add triggers to updatePanel_HKB_Container, which already exists at this
        ' point.
        module_HKB_Dashboard_Graphs()
        ' Also attaches the two report Click handlers, so this must run on every request, not only
        ' on first load, for the handlers to fire on postback.
        module_HKB_Dashboard_Reports()

        ' Render HKB Help Modal Window (or Slider depending on your needs) search tip content
        module_Modal_Help()
    End Sub

    ''' <summary>
    ''' Designer-only path reached from Render when Context is Nothing: it clears children and
    ''' builds a reduced tree with title, menu and graph area but no reports or help panel, then
    ''' renders it at once.
    ''' </summary>
    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)
        Me.Controls.Clear()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptType As Type = Me.[GetType]()

        ' Add HKB Stylesheet to page
        Dim linkStyle As New HtmlLink()
        With linkStyle
            .ID = "HKB_Style"
            .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
            .Attributes.Add("type", "text/css")
            .Attributes.Add("rel", "stylesheet")
        End With

        Dim ifd As New LiteralControl()
        ifd.Text = "<!-- cyneVik HKB Project Dashboard V1.1 for ASP.NET -->" & vbCrLf
        Me.Controls.Add(ifd)

        ' Here the container id is set through Attributes rather than ID, so the id is written
        ' exactly as given.
        panelContainer = New Panel()
        With panelContainer
            .Attributes.Add("id", Me.ID + "_panel_HKB_Dashboard")
            .Visible = Visible
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        ' There is no UpdatePanel on this path, so the container goes directly into Me.Controls.
        Me.Controls.Add(panelContainer)

        ' Create Table for page
        Dim tableTitle_Container As New Table()
        With tableTitle_Container
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .CssClass = CssClass
            .ToolTip = ToolTip
            .BackColor = BackColor
        End With
        panelContainer.Controls.Add(tableTitle_Container)

        Dim TableRowTitle As New TableRow()
        tableTitle_Container.Controls.Add(TableRowTitle)

        Dim tdTopCell As New TableCell()
        With tdTopCell
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.Height, "50px")
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
        End With
        TableRowTitle.Controls.Add(tdTopCell)

        ' HKB Page Title Bar Start  ==
        Dim _Title_Image_Hyperlink As New HyperLink()
        With _Title_Image_Hyperlink
            .ImageUrl = cs.GetWebResourceUrl(ScriptType, "HKB_Project.HKB_Header_850x50.png")
            .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
        End With
        tdTopCell.Controls.Add(_Title_Image_Hyperlink)
        ' HKB Page Title Bar End --

        module_HKB_MainMenu()
        module_HKB_Dashboard_Graphs()
        ' Renders the tree that was just rebuilt above, in place of the WebControl wrapper output.
        RenderContents(writer)

    End Sub

    ''' <summary>
    ''' Builds the menu row: a 2x2 grid of image links to the four dashboard pages, a status panel
    ''' with the domain label and two caption/value rows, and a trailing spacer cell.
    ''' </summary>
    Private Sub module_HKB_MainMenu()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        ' Outer menu table with one row whose three cells are the link grid (300px), the status
        ' panel (350px) and the spacer (200px).
        Dim _HKB_MainMenu_Table As New Table()
        With _HKB_MainMenu_Table
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .ToolTip = ToolTip
            .Attributes.Add("border", "0")
        End With
        panelContainer.Controls.Add(_HKB_MainMenu_Table)

        Dim _HKB_MainMenu_TableRow12 As New TableRow()
        _HKB_MainMenu_Table.Controls.Add(_HKB_MainMenu_TableRow12)

        ' Left cell holding the nested 2x2 link table; each inner cell is 150px by 32px, so two
        ' rows fill the 64px height.
        Dim _HKB_LoadingType_Container As New TableCell()
        With _HKB_LoadingType_Container
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
        End With
        _HKB_MainMenu_TableRow12.Controls.Add(_HKB_LoadingType_Container)

        Dim tableLoadingName As New Table()
        With tableLoadingName
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Attributes.Add("border", "0")
        End With
        _HKB_LoadingType_Container.Controls.Add(tableLoadingName)

        Dim tableLoadingName_TableRow1 As New TableRow()
        tableLoadingName.Controls.Add(tableLoadingName_TableRow1)

        Dim tableLoadingName_TableData_Landings As New TableCell()
        With tableLoadingName_TableData_Landings
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tableLoadingName_TableRow1.Controls.Add(tableLoadingName_TableData_Landings)

        ' Define Landings Link
        Dim hl_LandingPage_Link As HyperLink = New HyperLink()
        ' Each link's server ID is prefixed with the control ID, and ~ paths are resolved against
        ' the application root by HyperLink.
        With hl_LandingPage_Link
            .ID = Me.ID + "_hl_LandingPage_Link"
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Landings.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
            .Target = "_self"
            .ToolTip = "Examine actual current page landing results from search engines"
        End With
        tableLoadingName_TableData_Landings.Controls.Add(hl_LandingPage_Link)

        Dim tableLoadingName_TableData_Keywords As New TableCell()
        With tableLoadingName_TableData_Keywords
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tableLoadingName_TableRow1.Controls.Add(tableLoadingName_TableData_Keywords)

        ' Define Keywords Link
        Dim hl_Keywords_Link As HyperLink = New HyperLink()
        With hl_Keywords_Link
            .ID = Me.ID + "_hl_Keywords_Link"
            ' This page's own entry uses the ib_Keywords_ON image, while the other three links use
            ' their plain images.
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Keywords_ON.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Keyword.aspx"
            .Target = "_self"
            .ToolTip = "This is a detailed view into the actual keywords used to locate your website."
        End With
        tableLoadingName_TableData_Keywords.Controls.Add(hl_Keywords_Link)


        Dim tableLoadingName_TableRow2 As New TableRow()
        tableLoadingName.Controls.Add(tableLoadingName_TableRow2)

        Dim tableLoadingName_TableData_Crawlers As New TableCell()
        With tableLoadingName_TableData_Crawlers
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tableLoadingName_TableRow2.Controls.Add(tableLoadingName_TableData_Crawlers)

        ' Define Crawlers Link
        Dim hl_Crawlers_Link As HyperLink = New HyperLink()
        With hl_Crawlers_Link
            .ID = Me.ID + "_hl_Crawlers_Link"
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Crawlers.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
            .Target = "_self"
            .ToolTip = "Examine and confirm that your website is being crawled by search engines."
        End With
        tableLoadingName_TableData_Crawlers.Controls.Add(hl_Crawlers_Link)

        Dim tableLoadingName_TableData_Rampart As New TableCell()
        With tableLoadingName_TableData_Rampart
            .Style.Add(HtmlTextWriterStyle.Width, "150px")
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
        End With
        tableLoadingName_TableRow2.Controls.Add(tableLoadingName_TableData_Rampart)

        ' Define Rampart Link
        Dim hl_Rampart_Link As HyperLink = New HyperLink()
        With hl_Rampart_Link
            .ID = Me.ID + "_hl_Rampart_Link"
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Rampart.png")
            .NavigateUrl = "~/cyneVik/HKB/HKB_Rampart.aspx"
            .Target = "_self"
            .ToolTip = "This is a primitive defense system built into the HKB project, to protect your website from bad crawlers"
        End With
        tableLoadingName_TableData_Rampart.Controls.Add(hl_Rampart_Link)

        ' Status panel cell: a background image from the assembly, no repeat, with the nested
        ' table aligned to the top.
        Dim tableLoadingName_TableData_Fill As New TableCell()
        With tableLoadingName_TableData_Fill
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "350px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.HKB_BG_StatusPanel_300x64.png"))
            .Style.Add("background-repeat", "no-repeat")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_MainMenu_TableRow12.Controls.Add(tableLoadingName_TableData_Fill)

        Dim _HKB_MainMenu_Table_Fill As New Table()
        With _HKB_MainMenu_Table_Fill
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "340px")
        End With
        tableLoadingName_TableData_Fill.Controls.Add(_HKB_MainMenu_Table_Fill)

        Dim _HKB_MainMenu_Table_Fill_Row1 As New TableRow()
        _HKB_MainMenu_Table_Fill.Controls.Add(_HKB_MainMenu_Table_Fill_Row1)

        ' First status row spans both columns and holds the domain label in bold.
        Dim _HKB_MainMenu_LoadingFile_Container As New TableCell()
        With _HKB_MainMenu_LoadingFile_Container
            .ColumnSpan = 2
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Height, "22px")
            .Style.Add(HtmlTextWriterStyle.Width, "340")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
        End With
        _HKB_MainMenu_Table_Fill_Row1.Controls.Add(_HKB_MainMenu_LoadingFile_Container)

        ' Kept as a field; the placeholder text stays until OnLoad sets the request's host name on
        ' a first request.
        Me.lbl_HKB_Keyword_DomainName = New Label()
        With lbl_HKB_Keyword_DomainName
            .CssClass = CssStyle_LabelText
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "www.yourdomain.com"
        End With
        _HKB_MainMenu_LoadingFile_Container.Controls.Add(lbl_HKB_Keyword_DomainName)

        Dim _HKB_MainMenu_Table_Fill_Row2 As New TableRow()
        _HKB_MainMenu_Table_Fill.Controls.Add(_HKB_MainMenu_Table_Fill_Row2)

        Dim _HKB_MainMenu_Label_ItemTitleLoading As New TableCell()
        With _HKB_MainMenu_Label_ItemTitleLoading
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "240px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Direct Search Engine Page Landings:"
        End With
        _HKB_MainMenu_Table_Fill_Row2.Controls.Add(_HKB_MainMenu_Label_ItemTitleLoading)

        ' Value cells are right-aligned and colored with TextValue_FontColor; their text is the
        ' fixed string "15".
        Dim _HKB_MainMenu_Label_ItemValueLoading As New TableCell()
        With _HKB_MainMenu_Label_ItemValueLoading
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "100px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
            .Text = "15"
        End With
        _HKB_MainMenu_Table_Fill_Row2.Controls.Add(_HKB_MainMenu_Label_ItemValueLoading)

        Dim _HKB_MainMenu_Table_Fill_Row3 As New TableRow()
        _HKB_MainMenu_Table_Fill.Controls.Add(_HKB_MainMenu_Table_Fill_Row3)

        Dim _HKB_MainMenu_Label_ItemTitleBounceRate As New TableCell()
        With _HKB_MainMenu_Label_ItemTitleBounceRate
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "240px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Text = "Direct Search Engine Bounce Rate:"
        End With
        _HKB_MainMenu_Table_Fill_Row3.Controls.Add(_HKB_MainMenu_Label_ItemTitleBounceRate)

        Dim _HKB_MainMenu_Label_ItemValueBounceRate As New TableCell()
        With _HKB_MainMenu_Label_ItemValueBounceRate
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Height, "18px")
            .Style.Add(HtmlTextWriterStyle.Width, "100px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
            .Text = "15"
        End With
        _HKB_MainMenu_Table_Fill_Row3.Controls.Add(_HKB_MainMenu_Label_ItemValueBounceRate)

        ' Spacer cell completing the menu row's width.
        Dim _HKB_Module_Spacer As New TableCell()
        With _HKB_Module_Spacer
            .Style.Add(HtmlTextWriterStyle.Height, "64px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_MainMenu_TableRow12.Controls.Add(_HKB_Module_Spacer)

    End Sub


    ''' <summary>
    ''' Builds the graph section: a dark title row spanning two columns, then a row with a 200px
    ''' button column and a 650px display cell kept in td_HKB_Graph_Container_Image_Container.
    ''' </summary>
    Private Sub module_HKB_Dashboard_Graphs()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        ' Contains HKB Charts and Reports
        Dim _HKB_Graph_Container As New Panel()
        With _HKB_Graph_Container
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
        End With
        panelContainer.Controls.Add(_HKB_Graph_Container)

        ' Container inbetween Titlebar and content.
        Dim _HKB_Graph_Image_container As New Table()
        With _HKB_Graph_Image_container
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            .Attributes.Add("border", "0")
        End With
        _HKB_Graph_Container.Controls.Add(_HKB_Graph_Image_container)

        Dim _HKB_Graph_Image_container_title_row As New TableRow()
        _HKB_Graph_Image_container.Controls.Add(_HKB_Graph_Image_container_title_row)

        Dim _HKB_Graph_Image_container_Left_Title_Cell As New TableCell()
        With _HKB_Graph_Image_container_Left_Title_Cell
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            ' The section title is drawn as a left-aligned background image rather than text.
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.img_Keywords_ChartsGraphs.png"))
            .Style.Add("background-position", "left center")
            .Style.Add("background-repeat", "no-repeat")
        End With
        _HKB_Graph_Image_container_title_row.Controls.Add(_HKB_Graph_Image_container_Left_Title_Cell)

        Dim _HKB_Graph_Image_container_Content_table_row As New TableRow()
        _HKB_Graph_Image_container.Controls.Add(_HKB_Graph_Image_container_Content_table_row)

        Dim _HKB_Left_Image_container As New TableCell()
        With _HKB_Left_Image_container
            .Style.Add(HtmlTextWriterStyle.Height, "250px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_Graph_Image_container_Content_table_row.Controls.Add(_HKB_Left_Image_container)

        Dim _HKB_Left_Image_container_Table_b As New Table()
        With _HKB_Left_Image_container_Table_b
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_Left_Image_container.Controls.Add(_HKB_Left_Image_container_Table_b)

        Dim _HKB_Left_Image_container_TR_b1 As New TableRow()
        _HKB_Left_Image_container_Table_b.Controls.Add(_HKB_Left_Image_container_TR_b1)

        Dim _HKB_Left_Image_container_TD_b11 As New TableCell()
        With _HKB_Left_Image_container_TD_b11
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_Left_Image_container_TR_b1.Controls.Add(_HKB_Left_Image_container_TD_b11)

        ' Image button whose server ID is the control ID plus a fixed suffix; the trigger below
        ' refers to it by that same string.
        Dim ib_SE_PageLanding_Count As New ImageButton()
        With ib_SE_PageLanding_Count
            .ID = Me.ID + "_ib_SE_PageLanding_Count"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_SE_PageLanding_Count.png")
        End With
        _HKB_Left_Image_container_TD_b11.Controls.Add(ib_SE_PageLanding_Count)

        ' Create AsyncPostBackTrigger control.
        Dim asyncTrigger_SE_PageLanding_Count As New AsyncPostBackTrigger()
        ' The trigger's ControlID must equal the button's ID exactly, so changing one suffix
        ' without the other breaks the async link.
        With asyncTrigger_SE_PageLanding_Count
            .ControlID = Me.ID + "_ib_SE_PageLanding_Count"
            .EventName = "click"
        End With
        updatePanel_HKB_Container.Triggers.Add(asyncTrigger_SE_PageLanding_Count)

        Dim _HKB_Left_Image_container_TR_b2 As New TableRow()
        _HKB_Left_Image_container_Table_b.Controls.Add(_HKB_Left_Image_container_TR_b2)

        Dim _HKB_Left_Image_container_TD_b21 As New TableCell()
        With _HKB_Left_Image_container_TD_b21
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_Left_Image_container_TR_b2.Controls.Add(_HKB_Left_Image_container_TD_b21)

        ' Second graph button, built and triggered the same way as the first.
        Dim ib_SE_TimeLanded_Graph As New ImageButton()
        With ib_SE_TimeLanded_Graph
            .ID = Me.ID + "_ib_SE_TimeLanded_Graph"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_SE_TimeLanded_Graph.png")
        End With
        _HKB_Left_Image_container_TD_b21.Controls.Add(ib_SE_TimeLanded_Graph)

        ' Create AsyncPostBackTrigger control.
        Dim asyncTrigger_SE_TimeLanded_Graph As New AsyncPostBackTrigger()
        With asyncTrigger_SE_TimeLanded_Graph
            .ControlID = Me.ID + "_ib_SE_TimeLanded_Graph"
            .EventName = "click"
        End With
        updatePanel_HKB_Container.Triggers.Add(asyncTrigger_SE_TimeLanded_Graph)


        ' Stored in a field so other code can fill the display area once the section exists.
        td_HKB_Graph_Container_Image_Container = New TableCell()
        With td_HKB_Graph_Container_Image_Container
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_Graph_Image_container_Content_table_row.Controls.Add(td_HKB_Graph_Container_Image_Container)
    End Sub


    ''' <summary>
    ''' Builds the report section in the same layout as the graph section: a title row, a 200px
    ''' button column with two image buttons and a 650px cell that receives both report shells.
    ''' </summary>
    Private Sub module_HKB_Dashboard_Reports()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        ' Contains HKB Charts and Reports
        Dim _HKB_BaseHybridLayout_Container As New Panel()
        With _HKB_BaseHybridLayout_Container
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
        End With
        panelContainer.Controls.Add(_HKB_BaseHybridLayout_Container)

        ' Container inbetween Titlebar and content.
        Dim _HKB_BaseHybridLayout_Container_Sub As New Table()
        With _HKB_BaseHybridLayout_Container_Sub
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString())
            .Style.Add(HtmlTextWriterStyle.BorderColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        _HKB_BaseHybridLayout_Container.Controls.Add(_HKB_BaseHybridLayout_Container_Sub)

        Dim _HKB_BaseHybridLayout_Container_Sub_TR_Head As New TableRow()
        _HKB_BaseHybridLayout_Container_Sub.Controls.Add(_HKB_BaseHybridLayout_Container_Sub_TR_Head)

        Dim td_HKB_Report_Label_Container As New TableCell()
        With td_HKB_Report_Label_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.img_Keywords_DataReports.png"))
            .Style.Add("background-position", "left center")
            .Style.Add("background-repeat", "no-repeat")
        End With
        _HKB_BaseHybridLayout_Container_Sub_TR_Head.Controls.Add(td_HKB_Report_Label_Container)

        Dim _HKB_BaseHybridLayout_Container_Sub_TR_1 As New TableRow()
        _HKB_BaseHybridLayout_Container_Sub.Controls.Add(_HKB_BaseHybridLayout_Container_Sub_TR_1)

        Dim td_HKB_Landing_Page_Graph As New TableCell()
        With td_HKB_Landing_Page_Graph
            .Style.Add(HtmlTextWriterStyle.Height, "250px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#333333")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_BaseHybridLayout_Container_Sub_TR_1.Controls.Add(td_HKB_Landing_Page_Graph)

        Dim _HKB_BaseHybridLayout_Container_Sub_b As New Table()
        With _HKB_BaseHybridLayout_Container_Sub_b
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
            .Attributes.Add("border", "0")
        End With
        td_HKB_Landing_Page_Graph.Controls.Add(_HKB_BaseHybridLayout_Container_Sub_b)

        Dim _HKB_BaseHybridLayout_Container_Sub_TR_b1 As New TableRow()
        _HKB_BaseHybridLayout_Container_Sub_b.Controls.Add(_HKB_BaseHybridLayout_Container_Sub_TR_b1)

        Dim td_HKB_Load_KeywordStatistics_RawData_Report As New TableCell()
        With td_HKB_Load_KeywordStatistics_RawData_Report
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_BaseHybridLayout_Container_Sub_TR_b1.Controls.Add(td_HKB_Load_KeywordStatistics_RawData_Report)

        ' Clicking this button runs ib_Report_SE_KeywordStatisitcs_RawData_Click; the handler is
        ' attached on every request because the button is recreated each time.
        Dim ib_SE_KeywordStatistics_RawData_Report As New ImageButton()
        With ib_SE_KeywordStatistics_RawData_Report
            .ID = Me.ID + "_ib_SE_RawData_Report"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_SE_KeywordStatistics_RawData_Report.png")
            AddHandler .Click, AddressOf ib_Report_SE_KeywordStatisitcs_RawData_Click
        End With
        td_HKB_Load_KeywordStatistics_RawData_Report.Controls.Add(ib_SE_KeywordStatistics_RawData_Report)

        ' Create AsyncPostBackTrigger control.
        Dim asyncTrigger_SE_KeywordStatistics_RawData_Report As New AsyncPostBackTrigger()
        ' Ties the raw-data button to the UpdatePanel by the button's ID so its click is sent as
        ' an async postback.
        With asyncTrigger_SE_KeywordStatistics_RawData_Report
            .ControlID = Me.ID + "_ib_SE_RawData_Report"
            .EventName = "click"
        End With
        updatePanel_HKB_Container.Triggers.Add(asyncTrigger_SE_KeywordStatistics_RawData_Report)

        Dim _HKB_BaseHybridLayout_Container_Sub_TR_b2 As New TableRow()
        _HKB_BaseHybridLayout_Container_Sub_b.Controls.Add(_HKB_BaseHybridLayout_Container_Sub_TR_b2)

        Dim td_HKB_Load_Keyword_Journel_7Day As New TableCell()
        With td_HKB_Load_Keyword_Journel_7Day
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "200px")
        End With
        _HKB_BaseHybridLayout_Container_Sub_TR_b2.Controls.Add(td_HKB_Load_Keyword_Journel_7Day)

        ' Second report button; its handler shows the 7-day panel and fills it.
        Dim ib_SE_KeywordJournel_7Day As New ImageButton()
        With ib_SE_KeywordJournel_7Day
            .ID = Me.ID + "_ib_SE_KeywordJournel_7Day"
            .ImageAlign = ImageAlign.AbsMiddle
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_SE_KeywordStatistics_7Day_Report.png")
            AddHandler .Click, AddressOf ib_Report_SE_KeywordJournel_7Day_Click
        End With
        td_HKB_Load_Keyword_Journel_7Day.Controls.Add(ib_SE_KeywordJournel_7Day)

        ' Create AsyncPostBackTrigger control.
        Dim asyncTrigger_SE_KeywordJournel_7Day As New AsyncPostBackTrigger()
        With asyncTrigger_SE_KeywordJournel_7Day
            .ControlID = Me.ID + "_ib_SE_KeywordJournel_7Day"
            .EventName = "click"
        End With
        updatePanel_HKB_Container.Triggers.Add(asyncTrigger_SE_KeywordJournel_7Day)

        ' Field cell that both report shells are added into; it must exist before the two calls at
        ' the end of this method.
        td_HKB_Report_Container_Data_Container = New TableCell()
        With td_HKB_Report_Container_Data_Container
            .Style.Add(HtmlTextWriterStyle.Height, "450px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_BaseHybridLayout_Container_Sub_TR_1.Controls.Add(td_HKB_Report_Container_Data_Container)

        ' Both shells are built on every request so both panels always exist; only their Visible
        ' flags and filled content differ.
        module_HKB_Report_Keyword_RawKeywords()
        module_HKB_Report_Keyword_Journel_7Day()
    End Sub


    ''' <summary>
    ''' Builds only the raw report's frame: a 650px by 800px vertically scrolling panel, a heading
    ''' row with title, help icon and "Keywords" caption, and an empty container cell that
    ''' generate_HKB_Report_Keyword_RawKeywords fills later.
    ''' </summary>
    Private Sub module_HKB_Report_Keyword_RawKeywords()
        ' 1st Method = Instantiate HKB Report Class
        ' 2nd Method = Load Raw Report Data Fields
        ' 3rd Method = Render Report 
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        Dim HKB_Domain_Name As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper()

        ' Visible is set True here on every request; OnLoad and the click handlers decide
        ' afterwards which panel stays visible.
        panel_KeywordStatistics_RawData = New Panel()
        With panel_KeywordStatistics_RawData
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = System.Web.UI.WebControls.ScrollBars.Vertical
            .Visible = True
        End With
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_KeywordStatistics_RawData)

        Dim _HKB_Report_Container_Data As New Table()
        With _HKB_Report_Container_Data
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        panel_KeywordStatistics_RawData.Controls.Add(_HKB_Report_Container_Data)           ' Add table Data to panel

        Dim _HKB_Report_Table_TR_Head As New TableRow()
        _HKB_Report_Container_Data.Controls.Add(_HKB_Report_Table_TR_Head)

        Dim _HKB_Report_Table_HeadingName As New TableCell()
        With _HKB_Report_Table_HeadingName
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "80%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .VerticalAlign = VerticalAlign.Middle
        End With
        _HKB_Report_Table_TR_Head.Controls.Add(_HKB_Report_Table_HeadingName)

        Dim _HKB_Report_HeadingName As New Label()
        With _HKB_Report_HeadingName
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "All keyword strings (last landing date: last search engine, keywords: counter)&nbsp;"
        End With
        _HKB_Report_Table_HeadingName.Controls.Add(_HKB_Report_HeadingName)

        'RawData Help Ribbon
        Dim _HKB_Report_KeywordRawKeywords_HelpIcon As New Image()
        ' Help icon with a control-prefixed ID and a pointer cursor; it has no server-side
        ' handler.
        With _HKB_Report_KeywordRawKeywords_HelpIcon
            .ID = Me.ID + "_Keyword_Report_RawKeywords_HelpIcon"
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        _HKB_Report_Table_HeadingName.Controls.Add(_HKB_Report_KeywordRawKeywords_HelpIcon)

        Dim _HKB_Report_LandingTime As New TableCell()
        With _HKB_Report_LandingTime
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "20%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "20px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .VerticalAlign = VerticalAlign.Middle
        End With
        _HKB_Report_Table_TR_Head.Controls.Add(_HKB_Report_LandingTime)

        Dim _HKB_Report_LandingTimeHeading As New Label()
        With _HKB_Report_LandingTimeHeading
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "Keywords"
        End With
        _HKB_Report_LandingTime.Controls.Add(_HKB_Report_LandingTimeHeading)

        Dim _HKB_Report_Table_TR As New TableRow()
        _HKB_Report_Container_Data.Controls.Add(_HKB_Report_Table_TR)

        ' The fill target is kept in a field because filling happens later, from OnLoad or a click
        ' handler, not here.
        td_KWLJ_Report_RawData_Container = New TableCell()
        With td_KWLJ_Report_RawData_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_Report_Table_TR.Controls.Add(td_KWLJ_Report_RawData_Container)

    End Sub

    ''' <summary>
    ''' Fills td_KWLJ_Report_RawData_Container with one collapsible folder per record: a title row
    ''' with the shortened landing page and an Open toggle, a thin divider, and a hidden panel
    ''' listing the record's keywords in brackets. With zero records it adds a single "No records
    ''' were found" cell instead.
    ''' </summary>
    Private Sub generate_HKB_Report_Keyword_RawKeywords()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        ' Create Class
        Dim HKB_Domain_Name As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper()
        ' The report object supplies the count first, and that count sizes the array it is then
        ' asked to fill.
        Dim HKB_Keyword_Report_RawKeywords_Container As New HKB_Keyword_Report_RawKeywords()
        Dim RecordCount As Integer = CInt(HKB_Keyword_Report_RawKeywords_Container.get_Report_Count())
        ' VB sizes an array by its upper bound, so RecordCount 3 gives four slots, indices 0 to 3;
        ' the loop below reads only 0 to RecordCount - 1.
        Dim Keyword_Report_RawData_Record(RecordCount) As structure_Keyword_Report_RawData

        ' Load Raw Report Data Fields
        Dim x As Integer = HKB_Keyword_Report_RawKeywords_Container.create_Keyword_Statistics_Report(Keyword_Report_RawData_Record, RecordCount)

        ' An empty result produces one message cell rather than an empty list.
        If RecordCount = 0 Then

            Dim _HKB_Report_Data_Container As New Table()
            With _HKB_Report_Data_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Attributes.Add("border", "0")
            End With
            td_KWLJ_Report_RawData_Container.Controls.Add(_HKB_Report_Data_Container)

            Dim _HKB_Report_Folder_Container_TR1 As New TableRow()
            _HKB_Report_Data_Container.Controls.Add(_HKB_Report_Folder_Container_TR1)

            Dim td_KWLJ_Report_RawData_NoRecord As New TableCell()
            With td_KWLJ_Report_RawData_NoRecord
                ' Fixed id attribute, so only one such cell can exist per page.
                .Attributes.Add("id", "td_KWLJ_Report_RawData_NoRecord")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "250px;")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px;")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                .VerticalAlign = VerticalAlign.Middle
            End With
            _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_Report_RawData_NoRecord)

            Dim lbl_KWLJ_Report_RawData_NoRecord As New Label()
            With lbl_KWLJ_Report_RawData_NoRecord
                .CssClass = CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.1em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "No records were found"
            End With
            td_KWLJ_Report_RawData_NoRecord.Controls.Add(lbl_KWLJ_Report_RawData_NoRecord)

        Else

            ' x is reused as the loop index; each record's index is embedded in its element ids so
            ' the client-side handlers can find the matching toggle label and hidden panel.
            For x = 0 To RecordCount - 1

                ' Begin Landing Calendar Folder Structure
                Dim _HKB_Report_Folder_Container As New Table()
                With _HKB_Report_Folder_Container
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                td_KWLJ_Report_RawData_Container.Controls.Add(_HKB_Report_Folder_Container)

                Dim _HKB_Report_Folder_Container_TR1 As New TableRow()
                _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR1)

                Dim td_KWLJ_Report_RawData_PageName_Left As New TableCell()
                With td_KWLJ_Report_RawData_PageName_Left
                    ' Raw id attributes are written exactly as given, unlike server IDs, which
                    ' keeps them predictable for client script.
                    .Attributes.Add("id", "td_KWLJ_RawData_PageName_Left_" + x.ToString())
                    .Style.Add(HtmlTextWriterStyle.Height, "32px")
                    .Style.Add(HtmlTextWriterStyle.Width, "80%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                    .VerticalAlign = VerticalAlign.Middle
                End With
                _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_Report_RawData_PageName_Left)

                Dim lbl_KWLJ_RawData_PageName_Field As New Label()
                With lbl_KWLJ_RawData_PageName_Field
                    ' Server ID gets the control prefix plus the record index to keep each label
                    ' distinct.
                    .ID = Me.ID + "_lbl_KWLJ_RawData_PageName_Field_" + x.ToString()
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                    ' Label writes Text without encoding, so the shortened name is HTML-encoded
                    ' here; the full landing page goes into the tooltip.
                    .Text = HttpUtility.HtmlEncode(Keyword_Report_RawData_Record(x).m_landingPage_Eclipsed)
                    .ToolTip = Keyword_Report_RawData_Record(x).m_landingPage
                    ' Clicking the title calls the client function with three values that must
                    ' match ids set below: the hidden panel's id, the slider label's id and the
                    ' record index. For x = 2 these are
                    ' panel_KWLJ_RawData_Report_Folder_Container_2 and
                    ' _lbl_KWLJ_RawData_Report_Slider_Field_2.
                    .Attributes.Add("onclick", "expand_KWLJ_RawData_FolderContainer('" + "panel_KWLJ_RawData_Report_Folder_Container_" + x.ToString() + "', '" + "_lbl_KWLJ_RawData_Report_Slider_Field_" + x.ToString() + "', " + x.ToString() + ");")
                End With
                td_KWLJ_Report_RawData_PageName_Left.Controls.Add(lbl_KWLJ_RawData_PageName_Field)

                Dim td_KWLJ_RawData_PageName_Right As New TableCell()
                With td_KWLJ_RawData_PageName_Right
                    .Attributes.Add("id", "td_KWLJ_RawData_PageName_Right_" + x.ToString())
                    .Style.Add(HtmlTextWriterStyle.Height, "32px")
                    .Style.Add(HtmlTextWriterStyle.Width, "20%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .VerticalAlign = VerticalAlign.Middle
                End With
                _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_RawData_PageName_Right)

                Dim lbl_KWLJ_RawData_Report_Slider_Field As New Label()
                With lbl_KWLJ_RawData_Report_Slider_Field
                    ' This id is the second argument in both onclick strings of this record.
                    .Attributes.Add("id", "_lbl_KWLJ_RawData_Report_Slider_Field_" + x.ToString())
                    .CssClass = "_expandText"
                    .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' Initial toggle text; the folder starts collapsed because its panel is
                    ' rendered with display none.
                    .Text = "Open"
                End With
                td_KWLJ_RawData_PageName_Right.Controls.Add(lbl_KWLJ_RawData_Report_Slider_Field)

                Dim img_KWLJ_RawData_Report_Slider_Field As New Image()
                With img_KWLJ_RawData_Report_Slider_Field
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                    .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.slide_Down.png")
                    ' The arrow image calls the same function with the same arguments as the title
                    ' label, so either element toggles the folder.
                    .Attributes.Add("onclick", "expand_KWLJ_RawData_FolderContainer('" + "panel_KWLJ_RawData_Report_Folder_Container_" + x.ToString() + "', '" + "_lbl_KWLJ_RawData_Report_Slider_Field_" + x.ToString() + "', " + x.ToString() + ");")
                    .ToolTip = "Click to show or hide these records"
                End With
                td_KWLJ_RawData_PageName_Right.Controls.Add(img_KWLJ_RawData_Report_Slider_Field)

                Dim _HKB_Report_Folder_Container_TR2 As New TableRow()
                _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR2)

                Dim td_KWLJ_RawData_PageName_Div As New TableCell()
                With td_KWLJ_RawData_PageName_Div
                    .ColumnSpan = 2
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                End With
                _HKB_Report_Folder_Container_TR2.Controls.Add(td_KWLJ_RawData_PageName_Div)

                Dim _HKB_Report_Folder_Container_TR3 As New TableRow()
                _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR3)

                Dim td_KWLJ_Report_RawData_Frame_Container As New TableCell()
                With td_KWLJ_Report_RawData_Frame_Container
                    .ColumnSpan = 2
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                    .VerticalAlign = VerticalAlign.Top
                End With
                _HKB_Report_Folder_Container_TR3.Controls.Add(td_KWLJ_Report_RawData_Frame_Container)


                ' The field is overwritten on each pass, so after the loop it refers to the last
                ' record's panel; each panel is already attached to its own cell.
                panel_KWLJ_RawData_Report_Folder_Container = New Panel()
                With panel_KWLJ_RawData_Report_Folder_Container
                    ' Must equal the first string argument of the onclick handlers above, or the
                    ' toggle cannot find this panel.
                    .Attributes.Add("id", "panel_KWLJ_RawData_Report_Folder_Container_" + x.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, "610px")
                    .Style.Add(HtmlTextWriterStyle.Height, "auto")
                    ' Hidden at render time; only client script shows it.
                    .Style.Add(HtmlTextWriterStyle.Display, "none")
                    .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.Margin, "0px 5px")
                End With
                td_KWLJ_Report_RawData_Frame_Container.Controls.Add(panel_KWLJ_RawData_Report_Folder_Container)

                Dim _HKB_Report_Folder_Contents As New Table()
                With _HKB_Report_Folder_Contents
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "610px")
                    .Attributes.Add("border", "0")
                End With
                panel_KWLJ_RawData_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Contents)

                Dim _HKB_Report_Folder_Contents_TR1 As New TableRow()
                _HKB_Report_Folder_Contents.Controls.Add(_HKB_Report_Folder_Contents_TR1)

                ' Display each of the landing reports from this day
                Dim td_KWLJ_RawData_Report_Keywords_Field As New TableCell()
                With td_KWLJ_RawData_Report_Keywords_Field
                    .ID = Me.ID + "_td_KWLJ_RawData_Report_Keywords_Field_" + x.ToString()
                    .Style.Add(HtmlTextWriterStyle.Width, "600px")
                    .Style.Add(HtmlTextWriterStyle.Height, "64px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.Padding, "5px")
                    .VerticalAlign = VerticalAlign.Top
                End With
                _HKB_Report_Folder_Contents_TR1.Controls.Add(td_KWLJ_RawData_Report_Keywords_Field)


                ' Split the keyword data of this record into its single keywords
                Dim kwSet As String() = Keyword_Report_RawData_Record(x).m_keywordData.Split(","c)
                Dim y As Integer = 0

                ' Create Labels in the control and separate them with two sub strings [ ],[ ],
                For y = 0 To kwSet.Length - 1
                    ' Each keyword is drawn as three labels, " [ ", the keyword and " ], ", with
                    ' ids lbl_Keyword_Left_x_y, lbl_Keyword_Field_x_y and lbl_Keyword_Right_x_y;
                    ' for record 1, keyword 0 that is lbl_Keyword_Left_1_0 and so on.
                    Dim lbl_Keyword_Left As New Label()
                    With lbl_Keyword_Left
                        .Attributes.Add("id", "lbl_Keyword_Left_" + x.ToString() + "_" + y.ToString())
                        .CssClass = CssStyle_LabelText
                        .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                        .Text = " [ "
                    End With
                    td_KWLJ_RawData_Report_Keywords_Field.Controls.Add(lbl_Keyword_Left)

                    Dim lbl_Keyword_Field As New Label()
                    With lbl_Keyword_Field
                        .Attributes.Add("id", "lbl_Keyword_Field_" + x.ToString() + "_" + y.ToString())
                        .CssClass = CssStyle_Keyword_Field
                        ' The click passes the left bracket id, the keyword label itself and the
                        ' right bracket id to the client function, and return false stops any
                        ' default click action.
                        .Attributes.Add("onclick", "select_keywordField('lbl_Keyword_Left_" + x.ToString() + "_" + y.ToString() + "', this, 'lbl_Keyword_Right_" + x.ToString() + "_" + y.ToString() + "'); return false;")
                        .ToolTip = "Click to remove this keyword from view for clarity"
                        ' Keyword text is HTML-encoded because Label renders Text as raw markup.
                        .Text = HttpUtility.HtmlEncode(kwSet(y))
                    End With
                    td_KWLJ_RawData_Report_Keywords_Field.Controls.Add(lbl_Keyword_Field)

                    Dim lbl_Keyword_Right As New Label()
                    With lbl_Keyword_Right
                        .Attributes.Add("id", "lbl_Keyword_Right_" + x.ToString() + "_" + y.ToString())
                        .CssClass = CssStyle_LabelText
                        .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                        .Text = " ], "
                    End With
                    td_KWLJ_RawData_Report_Keywords_Field.Controls.Add(lbl_Keyword_Right)
                Next y

            Next x
        End If
    End Sub

    ''' <summary>
    ''' Builds the 7-day report's frame in the same shape as the raw report's: a scrolling 650px by
    ''' 800px panel, a heading row with title, help icon and "Day Name" caption, and an empty
    ''' container cell stored in td_KWLJ_7Day_Report_Container for
    ''' generate_HKB_Report_Keyword_Journel_7Day.
    ''' </summary>
    Private Sub module_HKB_Report_Keyword_Journel_7Day()
        ' 1st Method = Instantiate HKB Report Class
        ' 2nd Method = Load Raw Report Data Fields
        ' 3rd Method = Render Report 
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        Dim HKB_Domain_Name As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper()
        Dim LandingDate As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))

        ' Created visible; on a first request OnLoad hides it so the raw report is shown by
        ' default.
        panel_KeywordJournel_7Day = New Panel()
        With panel_KeywordJournel_7Day
            .Style.Add(HtmlTextWriterStyle.Height, "800px")
            .Style.Add(HtmlTextWriterStyle.Width, "650px")
            .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
            .ScrollBars = System.Web.UI.WebControls.ScrollBars.Vertical
            .Visible = True
        End With
        td_HKB_Report_Container_Data_Container.Controls.Add(panel_KeywordJournel_7Day)

        Dim _HKB_Report_HeadingTable As New Table()
        With _HKB_Report_HeadingTable
            .CssClass = CssClass
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Background_Color)
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
            .Attributes.Add("border", "0")
        End With
        panel_KeywordJournel_7Day.Controls.Add(_HKB_Report_HeadingTable)

        Dim _HKB_Report_Table_TR_Head As New TableRow()
        _HKB_Report_HeadingTable.Controls.Add(_HKB_Report_Table_TR_Head)

        Dim _HKB_Report_Table_HeadingName As New TableCell()
        With _HKB_Report_Table_HeadingName
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "80%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .VerticalAlign = VerticalAlign.Middle
        End With
        _HKB_Report_Table_TR_Head.Controls.Add(_HKB_Report_Table_HeadingName)

        Dim _HKB_Report_HeadingName As New Label()
        With _HKB_Report_HeadingName
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "Keywords Raw Capture Data Results"
        End With
        _HKB_Report_Table_HeadingName.Controls.Add(_HKB_Report_HeadingName)

        ' Statistics 7 Day Help Ribbon
        Dim _HKB_Report_KeywordStatistics_7Day_HelpIcon As New Image()
        With _HKB_Report_KeywordStatistics_7Day_HelpIcon
            .ID = Me.ID + "_Keyword_Report_Statistics_7Day_HelpIcon"
            .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.ib_Help_26.png")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
        End With
        _HKB_Report_Table_HeadingName.Controls.Add(_HKB_Report_KeywordStatistics_7Day_HelpIcon)

        Dim _HKB_Report_LandingTime As New TableCell()
        With _HKB_Report_LandingTime
            .Style.Add(HtmlTextWriterStyle.Height, "32px")
            .Style.Add(HtmlTextWriterStyle.Width, "20%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .VerticalAlign = VerticalAlign.Middle
        End With
        _HKB_Report_Table_TR_Head.Controls.Add(_HKB_Report_LandingTime)

        Dim _HKB_Report_LandingTimeHeading As New Label()
        With _HKB_Report_LandingTimeHeading
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
            .Text = "Day Name"
        End With
        _HKB_Report_LandingTime.Controls.Add(_HKB_Report_LandingTimeHeading)

        Dim _HKB_Report_HeadingTable_TR As New TableRow()
        _HKB_Report_HeadingTable.Controls.Add(_HKB_Report_HeadingTable_TR)

        ' Fill target for the day folders, kept as a field for the generator method.
        td_KWLJ_7Day_Report_Container = New TableCell()
        With td_KWLJ_7Day_Report_Container
            .ColumnSpan = 2
            .Style.Add(HtmlTextWriterStyle.Width, "625px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .VerticalAlign = VerticalAlign.Top
        End With
        _HKB_Report_HeadingTable_TR.Controls.Add(td_KWLJ_7Day_Report_Container)

    End Sub

    ''' <summary>
    ''' Fills the 7-day report on postback only: loads all journal records, keeps those whose
    ''' landing date falls within the last seven days from now, and groups consecutive records with
    ''' the same weekday under one collapsible day folder holding a link and a detail row per
    ''' record.
    ''' </summary>
    Private Sub generate_HKB_Report_Keyword_Journel_7Day()
        ' Used when postback happens on panel_KeywordStatistics_Journel_7Day
        ' or labels showing the date (reports show data in the last 7 days)

        If Page.IsPostBack = False Then
            ' On a first request nothing is added, so the 7-day container stays empty until its
            ' button is clicked.
            Exit Sub
        Else

            Dim cs As ClientScriptManager = Page.ClientScript
            Dim ScriptTyp As Type = Me.[GetType]()

            Dim HKB_Domain_Name As String = System.Web.HttpContext.Current.Request.Url.Host.ToUpper()
            Dim TodayDate As DateTime = CDate(DateTime.Now.ToString("yyyy-MM-dd"))

            ' Same load sequence as the raw report: count, array sized by that count as the upper
            ' bound, then a fill call with the array and count.
            Dim HKB_Keyword_Report_Journel_7Day_Container As New HKB_Keyword_Report_Journel_7Day()
            Dim RecordCount As Integer = CInt(HKB_Keyword_Report_Journel_7Day_Container.get_Report_Count())
            Dim Keyword_Report_Journel_7Day_Record(RecordCount) As structure_Keyword_Journal_7Day

            ' Load Raw Report Data Fields
            Dim x As Integer = HKB_Keyword_Report_Journel_7Day_Container.create_Keyword_Statistics_Report(Keyword_Report_Journel_7Day_Record, RecordCount)

            Dim seven_days_before As DateTime = DateTime.Now
            ' DateAdd keeps the current time of day, so the range start is exactly seven days
            ' before now. At 15:30, a record from the same weekday last week passes only if its
            ' landingDate is at 15:30 or later; a midnight-only date on that day is excluded.
            Dim Range_StartDate As Date = DateAdd(DateInterval.Day, -7, seven_days_before)

            ' DayID starts at -1, a value no DayOfWeek can take, so the first in-range record
            ' always opens a new folder.
            Dim dayCounter As Integer = 0
            Dim DayName As String = Nothing
            Dim DayID As Integer = -1

            ' With no records at all, one fixed message cell is shown.
            If RecordCount = 0 Then

                Dim _HKB_Report_Data_Container As New Table()
                With _HKB_Report_Data_Container
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")
                End With
                td_KWLJ_7Day_Report_Container.Controls.Add(_HKB_Report_Data_Container)

                Dim _HKB_Report_Folder_Container_TR1 As New TableRow()
                _HKB_Report_Data_Container.Controls.Add(_HKB_Report_Folder_Container_TR1)

                Dim td_KWLJ_Report_7Day_NoRecord As New TableCell()
                With td_KWLJ_Report_7Day_NoRecord
                    .Attributes.Add("id", "td_KWLJ_Report_7Day_NoRecord")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.Height, "250px;")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px;")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                    .VerticalAlign = VerticalAlign.Middle
                End With
                _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_Report_7Day_NoRecord)

                Dim lbl_KWLJ_Report_7Day_NoRecord As New Label()
                With lbl_KWLJ_Report_7Day_NoRecord
                    .CssClass = CssStyle_LabelText
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "1.1em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                    .Text = "No records were found"
                End With
                td_KWLJ_Report_7Day_NoRecord.Controls.Add(lbl_KWLJ_Report_7Day_NoRecord)

            Else

                ' x again doubles as the loop index and as the suffix that links each folder's
                ' title, toggle label and hidden panel.
                For x = 0 To RecordCount - 1

                    ' Out-of-range records are skipped before any row is built and leave DayID
                    ' unchanged.
                    If Keyword_Report_Journel_7Day_Record(x).landingDate >= Range_StartDate Then

                        ' DayOfWeek counts from Sunday = 0 to Saturday = 6, which the Select Case
                        ' below maps to English day names.
                        dayCounter = CInt(Keyword_Report_Journel_7Day_Record(x).landingDate.DayOfWeek)

                        Select Case (dayCounter)

                            Case 0
                                DayName = "Sunday"
                            Case 1
                                DayName = "Monday"
                            Case 2
                                DayName = "Tuesday"
                            Case 3
                                DayName = "Wednesday"
                            Case 4
                                DayName = "Thursday"
                            Case 5
                                DayName = "Friday"
                            Case 6
                                DayName = "Saturday"

                        End Select


                        ' Begin Landing Calendar Folder Structure

                        If DayID <> dayCounter Then
                            ' A new folder starts whenever the weekday differs from the previous
                            ' in-range record. Weekdays Mon, Mon, Tue, Mon give three folders
                            ' (Mon, Tue, Mon), so folders match calendar days only when records
                            ' arrive ordered by date.
                            DayID = dayCounter

                            Dim _HKB_Report_Folder_Container As New Table()
                            With _HKB_Report_Folder_Container
                                .CellSpacing = 0
                                .CellPadding = 0
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                .Attributes.Add("border", "0")
                            End With
                            td_KWLJ_7Day_Report_Container.Controls.Add(_HKB_Report_Folder_Container)

                            Dim _HKB_Report_Folder_Container_TR1 As New TableRow()
                            _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR1)

                            Dim td_KWLJ_Report_7Day_DayName_Left As New TableCell()
                            With td_KWLJ_Report_7Day_DayName_Left
                                ' Ids in a day folder use the index of the first record in that
                                ' group, not a running folder count.
                                .Attributes.Add("id", "td_KWLJ_Report_7Day_DayName_Left_" + x.ToString())
                                .Style.Add(HtmlTextWriterStyle.Width, "80%")
                                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            End With
                            _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_Report_7Day_DayName_Left)

                            Dim lbl_KWLJ_FolderName_7Day_Field As New Label()
                            With lbl_KWLJ_FolderName_7Day_Field
                                .ID = Me.ID + "_lbl_KWLJ_FolderName_7Day_Field_" + x.ToString()
                                .CssClass = CssStyle_PageLinks
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                .Style.Add(HtmlTextWriterStyle.FontSize, "0.80em")
                                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                                ' Folder title is the day name plus the landing date in "MMMM dd,
                                ' yyyy" form, with the month name taken from the current culture.
                                .Text = DayName + " - " + Keyword_Report_Journel_7Day_Record(x).landingDate.ToString("MMMM dd, yyyy")
                                ' The first argument must match the panel id set below,
                                ' _panel_KWLJ_7Day_Report_Folder_Container_ plus the same x, and
                                ' the second must match the slider label id.
                                .Attributes.Add("onclick", "expand_KWLJ_7DAY_FolderContainer('" + "_panel_KWLJ_7Day_Report_Folder_Container_" + x.ToString() + "', '" + "_lbl_KWLJ_7Day_Report_Slider_Field_" + x.ToString() + "', " + x.ToString() + ");")
                                .ToolTip = "Click to show or hide these records"
                            End With
                            td_KWLJ_Report_7Day_DayName_Left.Controls.Add(lbl_KWLJ_FolderName_7Day_Field)

                            Dim td_KWLJ_Report_7Day_DayName_Right As New TableCell()
                            With td_KWLJ_Report_7Day_DayName_Right
                                .Attributes.Add("id", "td_KWLJ_Report_7Day_DayName_Right_" + x.ToString())
                                .Style.Add(HtmlTextWriterStyle.Width, "20%")
                                .Style.Add(HtmlTextWriterStyle.Height, "32px;")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            End With
                            _HKB_Report_Folder_Container_TR1.Controls.Add(td_KWLJ_Report_7Day_DayName_Right)

                            Dim lbl_KWLJ_Slider_Field As New Label()
                            With lbl_KWLJ_Slider_Field
                                .Attributes.Add("id", "_lbl_KWLJ_7Day_Report_Slider_Field_" + x.ToString())
                                .CssClass = "_expandText"
                                .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                                .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                                .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                                .Text = "Open"
                            End With
                            td_KWLJ_Report_7Day_DayName_Right.Controls.Add(lbl_KWLJ_Slider_Field)

                            Dim img_KWLJ_Slider_Field As New Image()
                            With img_KWLJ_Slider_Field
                                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")
                                .ImageUrl = cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.slide_Down.png")
                                .Attributes.Add("onclick", "expand_KWLJ_7DAY_FolderContainer('" + "_panel_KWLJ_7Day_Report_Folder_Container_" + x.ToString() + "', '" + "_lbl_KWLJ_7Day_Report_Slider_Field_" + x.ToString() + "', " + x.ToString() + ");")
                                .ToolTip = "Click to show or hide these records"
                            End With
                            td_KWLJ_Report_7Day_DayName_Right.Controls.Add(img_KWLJ_Slider_Field)

                            Dim _HKB_Report_Folder_Container_TR2 As New TableRow()
                            _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR2)

                            Dim td_KWLJ_Report_7Day_DayName_Line As New TableCell()
                            With td_KWLJ_Report_7Day_DayName_Line
                                .ColumnSpan = 2
                                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                                .Style.Add(HtmlTextWriterStyle.Height, "5px;")
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(0,0,0)")
                            End With
                            _HKB_Report_Folder_Container_TR2.Controls.Add(td_KWLJ_Report_7Day_DayName_Line)

                            Dim _HKB_Report_Folder_Container_TR3 As New TableRow()
                            _HKB_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Container_TR3)

                            Dim td_KWLJ_Report_7Day_Frame_Container As New TableCell()
                            With td_KWLJ_Report_7Day_Frame_Container
                                .ColumnSpan = 2
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                                .VerticalAlign = VerticalAlign.Top
                            End With
                            _HKB_Report_Folder_Container_TR3.Controls.Add(td_KWLJ_Report_7Day_Frame_Container)

                            ' The field now points to this day's panel; later records of the same
                            ' group add their rows to it without creating a new folder.
                            panel_KWLJ_7Day_Report_Folder_Container = New Panel()
                            With panel_KWLJ_7Day_Report_Folder_Container
                                .Attributes.Add("id", "_panel_KWLJ_7Day_Report_Folder_Container_" + x.ToString())
                                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                                ' The day folder is rendered collapsed; client script shows it.
                                .Style.Add(HtmlTextWriterStyle.Display, "none")
                                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
                            End With
                            td_KWLJ_Report_7Day_Frame_Container.Controls.Add(panel_KWLJ_7Day_Report_Folder_Container)

                        End If

                        ' Each in-range record gets its own two-row table inside the current day's
                        ' panel.
                        Dim _HKB_Report_Folder_Contents As New Table()
                        With _HKB_Report_Folder_Contents
                            .CellSpacing = 0
                            .CellPadding = 0
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")
                            .Attributes.Add("border", "0")
                        End With
                        panel_KWLJ_7Day_Report_Folder_Container.Controls.Add(_HKB_Report_Folder_Contents)

                        Dim _HKB_Report_Folder_Contents_TR1 As New TableRow()
                        _HKB_Report_Folder_Contents.Controls.Add(_HKB_Report_Folder_Contents_TR1)

                        Dim td_KWLJ_7Day_Report_PageName As New TableCell()
                        With td_KWLJ_7Day_Report_PageName
                            .Style.Add(HtmlTextWriterStyle.Height, "26px")
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With
                        _HKB_Report_Folder_Contents_TR1.Controls.Add(td_KWLJ_7Day_Report_PageName)

                        Dim link_KWLJ_7Day_Report_PageName As New HyperLink()
                        With link_KWLJ_7Day_Report_PageName
                            .CssClass = CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                            ' The page name is used unchanged as the link target; the displayed
                            ' text is the HTML-encoded page name.
                            .NavigateUrl = (Keyword_Report_Journel_7Day_Record(x).pageName)
                            .Target = "_Blank"
                            .Text = HttpUtility.HtmlEncode(Keyword_Report_Journel_7Day_Record(x).pageName)
                            .ToolTip = Keyword_Report_Journel_7Day_Record(x).pageName
                        End With
                        td_KWLJ_7Day_Report_PageName.Controls.Add(link_KWLJ_7Day_Report_PageName)

                        Dim td_KWLJ_7Day_Report_DayName As New TableCell()
                        With td_KWLJ_7Day_Report_DayName
                            .Style.Add(HtmlTextWriterStyle.Height, "26px")
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(50,50,50)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With
                        _HKB_Report_Folder_Contents_TR1.Controls.Add(td_KWLJ_7Day_Report_DayName)

                        Dim lbl_KWLJ_7Day_Report_DayName As New Label()
                        With lbl_KWLJ_7Day_Report_DayName
                            .CssClass = CssStyle_Text
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Text = DayName
                        End With
                        td_KWLJ_7Day_Report_DayName.Controls.Add(lbl_KWLJ_7Day_Report_DayName)

                        Dim _HKB_Report_Folder_Contents_TR2 As New TableRow()
                        _HKB_Report_Folder_Contents.Controls.Add(_HKB_Report_Folder_Contents_TR2)

                        Dim td_KWLJ_Report_Journel_7Day_Raw_Details As New TableCell()
                        With td_KWLJ_Report_Journel_7Day_Raw_Details
                            .CssClass = CssStyle_Text
                            .Style.Add(HtmlTextWriterStyle.Height, "26px")
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingBottom, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .VerticalAlign = VerticalAlign.Middle
                            ' Builds raw markup for the detail cell: landing date, time of day (a
                            ' TimeSpan, such as 09:05:30), a link whose href goes through LinkHref
                            ' and whose text is the encoded search engine name, the encoded source
                            ' address in white, the encoded engine index and the encoded keyword
                            ' string in tan. TableCell writes Text unencoded, so each field is
                            ' encoded here one by one.
                            .Text = "[" & Keyword_Report_Journel_7Day_Record(x).landingDate & " - " & Keyword_Report_Journel_7Day_Record(x).landingTime.TimeOfDay.ToString() & ", <a href=""" & LinkHref(CStr(Keyword_Report_Journel_7Day_Record(x).raw_Data)) & """ target=""_blank"" class=""HKB_Hyperlink11"" style=""color: white; text-decoration: underline;"">" & HttpUtility.HtmlEncode(Keyword_Report_Journel_7Day_Record(x).searchEngineName) & "</a>, <span style=""color: white;"">(" & HttpUtility.HtmlEncode(Keyword_Report_Journel_7Day_Record(x).sourceIPAddress) & ")</span>, " & HttpUtility.HtmlEncode(Keyword_Report_Journel_7Day_Record(x).searchEngineIndex) & ", <span style=""color: Tan;"">" & HttpUtility.HtmlEncode(Keyword_Report_Journel_7Day_Record(x).keyword_String) & "</span>]"
                        End With
                        _HKB_Report_Folder_Contents_TR2.Controls.Add(td_KWLJ_Report_Journel_7Day_Raw_Details)

                        ' Right-hand cell paired with the detail cell, giving the same 90/10 split
                        ' as the row above.
                        Dim td_KWLJ_Report_Journel_7Day_Raw_Spacer As New TableCell()
                        With td_KWLJ_Report_Journel_7Day_Raw_Spacer
                            .Style.Add(HtmlTextWriterStyle.Height, "26px")
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
                            .Style.Add(HtmlTextWriterStyle.PaddingBottom, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .VerticalAlign = VerticalAlign.Middle
                        End With
                        _HKB_Report_Folder_Contents_TR2.Controls.Add(td_KWLJ_Report_Journel_7Day_Raw_Spacer)

                    End If
                Next x
            End If
        End If
    End Sub


    Private Shared Function LinkHref(ByVal url As String) As String
        If url IsNot Nothing AndAlso (url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse url.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
            Return HttpUtility.HtmlAttributeEncode(url)
        End If
        Return "#"
    End Function


    ' This modal is designed for a slide down technique for emphasis 
    Private Sub module_Modal_Help()
        ' Builds the help box as a 500px by 400px panel with display none, holding a banner row
        ' and an empty 354px content panel with a control-prefixed ID.
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim ScriptTyp As Type = Me.[GetType]()

        Dim panel_HKB_Keyword_Help_Container As New Panel()
        With panel_HKB_Keyword_Help_Container
            .ID = Me.ID + "_panel_HKB_Keyword_Help_Container"
            .Style.Add(HtmlTextWriterStyle.Width, "500px")
            .Style.Add(HtmlTextWriterStyle.Height, "400px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(20,20,20)")
            .Style.Add(HtmlTextWriterStyle.Display, "none")
            .Style.Add("border", "solid 2px rgb(80,80,80)")
        End With
        ' Added to Me.Controls rather than the UpdatePanel, so async postbacks do not re-render
        ' it.
        Me.Controls.Add(panel_HKB_Keyword_Help_Container)

        Dim panel_HKB_Keyword_Help_Container_Table As New Table()
        With panel_HKB_Keyword_Help_Container_Table
            .CellSpacing = 0
            .CellPadding = 0
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Attributes.Add("border", "0")
        End With
        panel_HKB_Keyword_Help_Container.Controls.Add(panel_HKB_Keyword_Help_Container_Table)

        Dim panel_HKB_Keyword_Help_Container_TR1 As New TableRow()
        panel_HKB_Keyword_Help_Container_Table.Controls.Add(panel_HKB_Keyword_Help_Container_TR1)

        Dim panel_HKB_Keyword_Help_Container_TD_Banner As New TableCell()
        With panel_HKB_Keyword_Help_Container_TD_Banner
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "46px")
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(ScriptTyp, "HKB_Project.HKB_Keywords_Help_Banner.png"))
            .Style.Add("background-repeat", "no-repeat")
            .Style.Add("background-position", "top left")
        End With
        panel_HKB_Keyword_Help_Container_TR1.Controls.Add(panel_HKB_Keyword_Help_Container_TD_Banner)

        Dim panel_HKB_Keyword_Help_Container_TR2 As New TableRow()
        panel_HKB_Keyword_Help_Container_Table.Controls.Add(panel_HKB_Keyword_Help_Container_TR2)

        Dim panel_HKB_Keyword_Help_Container_TD_Content As New TableCell()
        With panel_HKB_Keyword_Help_Container_TD_Content
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "354px")
            .VerticalAlign = VerticalAlign.Top
        End With
        panel_HKB_Keyword_Help_Container_TR2.Controls.Add(panel_HKB_Keyword_Help_Container_TD_Content)

        ' Panel that holds help child controls
        Dim panel_HKB_Keyword_Help_Content As New Panel()
        With panel_HKB_Keyword_Help_Content
            .ID = Me.ID + "_panel_HKB_Keyword_Help_Content"
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "354px")
        End With
        panel_HKB_Keyword_Help_Container_TD_Content.Controls.Add(panel_HKB_Keyword_Help_Content)

    End Sub


    ''' <summary>
    ''' Runs before postback events. On every request it enforces the session login; on a first
    ''' request it shows the raw panel, hides the 7-day panel, runs the file and folder check, puts
    ''' the host name in the domain label and fills the raw report. On postbacks the click handlers
    ''' fill reports after this method.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Check the login state kept in the session before displaying.
        Dim HKB_Password As String = Nothing

        ' A missing HKB_Login entry and one that compares equal to False both lead to a redirect;
        ' Response.Redirect with one argument ends the response, so the rest of OnLoad does not
        ' run.
        If HttpContext.Current.Session("HKB_Login") IsNot Nothing Then
            If HttpContext.Current.Session("HKB_Login") = False Then
                HttpContext.Current.Response.Redirect("HKB_Login.aspx")
            Else
                ' For a logged-in session, the HKB_Q1 session value is read into a local.
                HKB_Password = CStr(HttpContext.Current.Session("HKB_Q1"))
            End If
        Else
            ' redirect user to a new location.
            HttpContext.Current.Response.Redirect("HKB_Login.aspx")
        End If

        ' IF NOT POSTBACK DO NOT RUN
        If Page.IsPostBack = False Then

            ' Load default panel that is shown
            Me.panel_KeywordStatistics_RawData.Visible = True
            ' The default view on first load is the raw keyword report.
            Me.panel_KeywordJournel_7Day.Visible = False

            ' check for files and folders that are needed and if not present create them instantly.
            Dim HKB_Keyword_Container As New HKB_Keyword_Class
            Dim HKB_Folder_Exists As Boolean = False
            ' HKB_Keyword_Class.check_For_FilesAndFolders is called once per first load; its
            ' Boolean result is stored but not branched on.
            HKB_Folder_Exists = HKB_Keyword_Container.check_For_FilesAndFolders()
            HKB_Keyword_Container = Nothing

            Dim HKB_Domain_Name As String = Nothing
            ' Get Domain Name
            HKB_Domain_Name = Me.Context.Request.Url.Host.ToUpper()

            ' Update the domain name textbox to display the domain name that is currently loading in the vicinity.
            Me.lbl_HKB_Keyword_DomainName.Text = HKB_Domain_Name

            ' load database and create report.
            generate_HKB_Report_Keyword_RawKeywords()
        End If

    End Sub


    ' ReportImageEvents
    Protected Sub ib_Report_SE_KeywordStatisitcs_RawData_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)
        ' Postback control runs when clicked.
        If Me.Page.IsPostBack Then
            ' Runs after OnLoad on the postback from the raw-data button: shows the raw panel,
            ' hides the 7-day panel and rebuilds the raw report rows.
            Me.panel_KeywordStatistics_RawData.Visible = True
            Me.panel_KeywordJournel_7Day.Visible = False
            generate_HKB_Report_Keyword_RawKeywords()
        End If
    End Sub

    Protected Sub ib_Report_SE_KeywordJournel_7Day_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)
        ' Postback control runs when clicked.
        If Me.Page.IsPostBack Then
            ' Mirror of the handler above; generate_HKB_Report_Keyword_Journel_7Day also requires
            ' a postback, which this path always is.
            Me.panel_KeywordStatistics_RawData.Visible = False
            Me.panel_KeywordJournel_7Day.Visible = True
            generate_HKB_Report_Keyword_Journel_7Day()
        End If
    End Sub


    ''' <summary>
    ''' Signature matches XmlSerializer's UnknownNode event; the empty body means any unknown node
    ''' it receives is ignored.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub

    ''' <summary>
    ''' Signature matches XmlSerializer's UnknownAttribute event; it reads e.Attr into a local and
    ''' does nothing further.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub


    ''' <summary>
    ''' Appends one entry to a text log under ~/cyneVik/HKB/logs, writing the message and, on the
    ''' next line, the stack trace in square brackets.
    ''' </summary>
    Private Sub Record_HKB_Dashboard_Errors(ByVal ErrorMessage As String, ByVal StackTrace As String)
        Try
            Dim oWrite As StreamWriter
            Dim myPath As String = Context.Server.MapPath("~/cyneVik/HKB/logs/HKB_Keyword_Control_Errors.txt")

            ' Both values are rebuilt from formatted strings: the date has a midnight time and the
            ' time has the default date part, so CStr prints only the date for the first and only
            ' the time for the second.
            Dim HKB_Date As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim HKB_Time As Date = CDate(DateTime.Now.ToString("HH:mm:ss"))

            ' The True argument opens the file for appending, so earlier entries are kept;
            ' StreamWriter creates the file if it is missing.
            oWrite = New StreamWriter(myPath, True)
            Dim writeLine As String = CStr(HKB_Date) & " - " & CStr(HKB_Time) & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]"
            oWrite.WriteLine(writeLine)
            oWrite.Flush()
            oWrite.Close()
            oWrite = Nothing

        Catch ex As Exception

            ' Try to Record Record Error in Log
            Record_HKB_Dashboard_Errors(ex.Message.ToString(), ex.StackTrace.ToString())
            Return
        End Try
    End Sub

    ' Modal dialogs
    <Category("Modal Progress Properties"), _
    Bindable(True), _
    Localizable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    DefaultValue("")> _
    Public Property Modal_Progress_FontColor() As String
        Get
            Dim s As String = CStr(Me.ViewState("Modal_Progress_FontColor"))
            ' Font color for the progress template, "#C0C0C0" when unset; OnInit reads it while
            ' building the template, so it must be set before Init to take effect.
            Return If(s Is Nothing, "#C0C0C0", s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Modal_Progress_FontColor") = value
        End Set
    End Property

    <Category("Modal Progress Properties"), _
    Bindable(True), _
    Localizable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    DefaultValue("")> _
    Public Property Modal_Progress_BGColor() As String
        Get
            Dim s As String = CStr(Me.ViewState("Modal_Progress_BGColor"))
            ' Background color for the progress template, "#000000" when unset, read once in
            ' OnInit.
            Return If(s Is Nothing, "#000000", s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Modal_Progress_BGColor") = value
        End Set
    End Property

    <Category("Modal Progress Properties"), _
    Bindable(True), _
    Localizable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    DefaultValue("")> _
    Public Property Modal_Progress_BorderColor() As String
        Get
            Dim s As String = CStr(Me.ViewState("Modal_Progress_BorderColor"))
            ' Border color for the progress template, "#404040" when unset, read once in OnInit.
            Return If(s Is Nothing, "#404040", s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Modal_Progress_BorderColor") = value
        End Set
    End Property

    <Category("Modal Progress Properties"), _
    Bindable(True), _
    Localizable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    DefaultValue("")> _
    Public Property Modal_Progress_ZIndex() As String
        Get
            Dim s As String = CStr(Me.ViewState("Modal_Progress_ZIndex"))
            ' Kept as a string and passed unchanged to the template; "101010" is returned when
            ' unset, so the value is not checked as a number here.
            Return If(s Is Nothing, "101010", s)
        End Get
        Set(ByVal value As String)
            Me.ViewState("Modal_Progress_ZIndex") = value
        End Set
    End Property

End Class
End Namespace
