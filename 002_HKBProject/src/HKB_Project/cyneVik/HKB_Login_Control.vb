' Builds an ASP.NET login form as a server control, creating its whole child tree in OnInit on
' every request. The tree is an UpdatePanel holding a bordered panel, nested tables over an
' embedded background image, two text boxes and a submit button, plus an UpdateProgress and a
' hidden panel of helper text boxes for client script. Appearance and language settings live in
' ViewState and are read while that tree is built. On postback the button's Click handler filters
' the entered values and asks verify_Credentials for a status code. It then either stores session
' values and redirects or writes a message into the header label.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Resources
Imports System.Reflection

Imports HKB_Project.cyneVik

Namespace HKB_Project.cyneVik


    ''' <summary>
    ''' The ToolboxData markup is what the designer inserts when the control is dropped on a page,
    ''' with {0} replaced by the registered tag prefix. At run time the visible output comes
    ''' entirely from the child controls added in OnInit and the helper routines it calls; Render
    ''' only chooses between that tree and RenderDesignMode.
    ''' </summary>
    <ToolboxData("<{0}:HKB_Login_Control runat=server></{0}:HKB_Login_Control>"), _
     DefaultProperty("Text")> _
    Public Class HKB_Login_Control
        Inherits WebControl


        ''' <summary>
        ''' Resource manager chosen from Localization by OnInit or RenderDesignMode. OnInit hands it
        ''' to the progress template, so the Select Case that sets it has to run before the template
        ''' is built.
        ''' </summary>
        Dim rm As System.Resources.ResourceManager
        ''' <summary>
        ''' Culture chosen by the same Select Case as rm: en-US, fr-CA or es-MX, matching the
        ''' resource set picked for each language.
        ''' </summary>
        Dim ci As System.Globalization.CultureInfo

        ''' <summary>
        ''' Outer container for the form. Its ID is also given to the UpdateProgress, which ties the
        ''' progress template to async postbacks that come from this panel.
        ''' </summary>
        Dim updatePanel_HKB_Login_Container As UpdatePanel
        Dim panelContainer As Panel
        ''' <summary>
        ''' Status label created only by module_HKB_SplashScreen; it holds Nothing until that
        ''' routine has run.
        ''' </summary>
        Dim lbl_SplashStatus As Label


        ''' <summary>
        ''' Kept as a field because the Click handler replaces its text with a failure message,
        ''' which reaches the browser through the UpdatePanel refresh.
        ''' </summary>
        Dim lbl_Login_Form_Header_Label As Label

        ''' <summary>
        ''' Both boxes are fields so that OnLoad can focus the account box and the Click handler can
        ''' read both values after postback data has been loaded into them.
        ''' </summary>
        Dim txt_Login_Form_AccountName_Field As TextBox
        Dim txt_Login_Form_Password_Field As TextBox


        '#######################################################################
        '# DESIGN TIME LOOK AND APPEARANCE FOR THE WEB CONTROL

        Public Enum _Localization
            ''' <summary>
            ''' Member order fixes the underlying values: English is 0, Française 1 and Español 2,
            ''' so an unset Localization reads back as English.
            ''' </summary>
            English
            Française
            Español
        End Enum

#Region "Page Localization Properties"

        <Bindable(True), _
        Localizable(True), _
        DefaultValue("English"), _
        Category("Program Localization"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Localization() As _Localization
            Get
                ' When the key is absent, ViewState returns Nothing, and that converts to the
                ' enum's zero value, so the getter yields English rather than failing.
                Return (ViewState("Localization"))
            End Get
            Set(ByVal Value As _Localization)
                ViewState("Localization") = Value
            End Set
        End Property

#End Region

#Region "Page Appearance"

        ' CSS STYLE PROPERTIES
        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("CssStyle for regular text")> _
        Public Property CssStyle_Text() As String
            Get
                ' Every string appearance property follows this pattern: an absent key gives
                ' String.Empty instead of Nothing, so callers can assign or concatenate the value
                ' without a null check.
                Dim _str As String = ViewState("CssStyle_Text")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_Text") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("CssStyle for small text")> _
        Public Property CssStyle_MiniText() As String
            Get
                Dim _str As String = ViewState("CssStyle_MiniText")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_MiniText") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("CssStyle for labels with emphasis")> _
        Public Property CssStyle_LabelText() As String
            Get
                Dim _str As String = ViewState("CssStyle_LabelText")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_LabelText") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("Font color for regular text")> _
        Public Property Text_FontColor() As String
            Get
                Dim _str As String = ViewState("Text_FontColor")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Text_FontColor") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("font color for text that contains a value like a number")> _
        Public Property TextValue_FontColor() As String
            Get
                Dim _str As String = ViewState("TextValue_FontColor")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextValue_FontColor") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("Set the Background Color of the control")> _
        Public Property Background_Color() As String
            Get
                ' Stored as free text; the value is passed on as given, so any CSS color syntax
                ' the browser accepts can be used.
                Dim _str As String = ViewState("Background_Color")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Background_Color") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Page Appearance"), _
        Description("CssStyle for Page Links")> _
        Public Property CssStyle_PageLinks() As String
            Get
                Dim _str As String = ViewState("CssStyle_PageLinks")
                If _str Is Nothing Then
                    Return (String.Empty)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("CssStyle_PageLinks") = Value
            End Set
        End Property

#End Region

#Region "Modal Progress Indicator Properties"

#Region "Modal Progress Indicator Properties"

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Modal Progress Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Modal_Progress_FontColor() As String
            Get
                ' Unlike the appearance properties above, the modal progress getters fall back to
                ' fixed colors. The progress template therefore receives concrete values even when
                ' the page sets none, for example #C0C0C0 for the font.
                Dim _str As String = ViewState("Modal_Progress_FontColor")
                If _str Is Nothing Then
                    Return ("#C0C0C0")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_FontColor") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Modal Progress Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Modal_Progress_BGColor() As String
            Get
                Dim _str As String = ViewState("Modal_Progress_BGColor")
                If _str Is Nothing Then
                    Return ("#000000")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_BGColor") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Modal Progress Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Modal_Progress_BorderColor() As String
            Get
                Dim _str As String = ViewState("Modal_Progress_BorderColor")
                If _str Is Nothing Then
                    Return ("#404040")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_BorderColor") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Modal Progress Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Modal_Progress_ZIndex() As String
            Get
                Dim _str As String = ViewState("Modal_Progress_ZIndex")
                If _str Is Nothing Then
                    ' The default z-index is kept as text, like the colors, and OnInit copies it
                    ' to the progress template unchanged.
                    Return ("101010")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("Modal_Progress_ZIndex") = Value
            End Set
        End Property

#End Region

#End Region

#Region "Fancy TextBox Paint Mode Properties"

        'TEXTBOX COLOR PROPERTIES
        ' MODE : PAINT ON TIMER
        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_PaintMode() As Boolean
            Get
                ' The setter stores a Boolean, but the getter reads it back through a String
                ' variable. True becomes "True" and converts back to True on return. A missing key
                ' yields False, which leaves both text boxes without paint-mode styling.
                Dim _str As String = ViewState("TextBox_PaintMode")
                If _str Is Nothing Then
                    Return (False)
                End If
                Return (_str)
            End Get
            Set(ByVal Value As Boolean)
                ViewState("TextBox_PaintMode") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_BGColor_Blur() As String
            Get
                ' The blur colors serve three purposes: the starting inline colors of both text
                ' boxes in paint mode, the arguments of their onBlur handlers, and the text of the
                ' hidden focus helper box.
                Dim _str As String = ViewState("TextBox_BGColor_Blur")
                If _str Is Nothing Then
                    Return ("#D9D7C5")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_BGColor_Blur") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_FontColor_Blur() As String
            Get
                Dim _str As String = ViewState("TextBox_FontColor_Blur")
                If _str Is Nothing Then
                    Return ("rgb(0,0,0)")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_FontColor_Blur") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_BGColor_Focus() As String
            Get
                ' The focus colors appear only inside the onFocus handler strings, so they take
                ' effect in the browser when a box gains focus and never on the server.
                Dim _str As String = ViewState("TextBox_BGColor_Focus")
                If _str Is Nothing Then
                    Return ("rgb(255,255,255)")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_BGColor_Focus") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_FontColor_Focus() As String
            Get
                Dim _str As String = ViewState("TextBox_FontColor_Focus")
                If _str Is Nothing Then
                    Return ("rgb(0,0,0)")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_FontColor_Focus") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_BGColor_Error() As String
            Get
                ' The error background is not applied to any control on the server.
                ' module_jquery_helpers places it in the hidden _txt_Error_Field box, where client
                ' script can read it.
                Dim _str As String = ViewState("TextBox_BGColor_Error")
                If _str Is Nothing Then
                    Return ("#FFCCCC")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_BGColor_Error") = Value
            End Set
        End Property

        <Bindable(True), _
        Localizable(True), _
        DefaultValue(""), _
        Category("Login Form Properties"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property TextBox_FontColor_Error() As String
            Get
                Dim _str As String = ViewState("TextBox_FontColor_Error")
                If _str Is Nothing Then
                    Return ("#303030")
                End If
                Return (_str)
            End Get
            Set(ByVal Value As String)
                ViewState("TextBox_FontColor_Error") = Value
            End Set
        End Property

#End Region


#Region "DESIGN TIME AND RUNTIME MODULES"

        '#######################################################################
        '# DYNAMIC UI COMPONENTS
        '# SELECT THE APPROPRIATE MODULE FOR THE PLATFORM


        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' At design time there is no HttpContext, so Context is Nothing and the designer path
            ' runs. At run time RenderContents writes the child tree built in OnInit. Because base
            ' Render is not called, the WebControl's own wrapping begin and end tags are not
            ' written.
            If (Me.Context IsNot Nothing) Then
                RenderContents(writer)
            Else
                RenderDesignMode(writer)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the entire child tree on every request, postbacks included. The text boxes and
        ''' the button therefore exist with the same IDs before postback data is loaded and before
        ''' the Click event is raised; building them later in the life cycle would lose the entered
        ''' values and the event.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            '# SCRIPT RESOURCE MANAGER INITIALIZATION :: HANDLES PAGES READY FOR ACTION
            '# PRELOAD ALL THE NECESSARY FILES BEFORE THE PAGE DISPLAYS

            Me.Controls.Clear()

            '# INITIALIZATION AND VALIDATION OF REQUISITE OBJECTS

            Dim cs As ClientScriptManager = Page.ClientScript
            ' cstype is the type used in the registration checks and in GetWebResourceUrl, which
            ' resolves resource names against this control's assembly, where the scripts and the
            ' splash image are embedded.
            Dim cstype As Type = Me.GetType

            ' Runs before the progress template is built because that template receives rm. If
            ' Localization held a value outside the three members, no Case would match and rm and
            ' ci would keep whatever they held before.
            Select Case Localization
                Case HKB_Login_Control._Localization.English
                    rm = New ResourceManager("HKB_Project.labels_en", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("en-US")
                Case HKB_Login_Control._Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("fr-CA")

                Case HKB_Login_Control._Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("es-MX")

            End Select

            '# COMMENTS ARE ALWAYS GOOD

            Dim cmntOutput As New LiteralControl
            ' Added first, so this HTML comment precedes the rest of the control's markup in the
            ' page output.
            cmntOutput.Text = "<!-- cyneVik HKB Project Login V2013 for ASP.NET -->" & ControlChars.CrLf

            Me.Controls.Add(cmntOutput)

            '# LOAD REQUISITE SCRIPTS FOR RELIABLE AJAX HANDLING

            If Not cs.IsClientScriptIncludeRegistered(cstype, "jquery-1.8.2.min.js") Then

                ' Each include is checked by key before registering. The URL names the embedded
                ' resource by its full name under the HKB_Project namespace, so renaming or moving
                ' the embedded file requires changing this string.
                cs.RegisterClientScriptInclude("jquery-1.8.2.min.js", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery-1.8.2.min.js"))

            End If

            ' The login and colorswap scripts are registered after jQuery, and includes are
            ' written to the page in registration order, so these scripts load after the library.
            If Not cs.IsClientScriptIncludeRegistered(cstype, "jquery.login.js") Then

                cs.RegisterClientScriptInclude("jquery.login.js", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery.login.js"))

            End If

            If Not cs.IsClientScriptIncludeRegistered(cstype, "jquery.colorswap.js") Then

                cs.RegisterClientScriptInclude("jquery.colorswap.js", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery.colorswap.js"))

            End If

            '# INJECT REQUISITE CSS FILE

            Dim htmlLink As New HtmlLink
            With htmlLink
                .ID = "HKB_Style"
                ' The stylesheet path is application-relative, so the CSS file must exist at that
                ' location in the site rather than inside the assembly.
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With
            ' Page.Header is Nothing unless the page's head element has runat=server, so any page
            ' hosting this control needs a server-side head for this line to succeed.
            Me.Page.Header.Controls.Add(htmlLink)


            '########################################################################################################
            '# CORE CONTROL ELEMENT ::  CONTAINS ALL PRIMARY UI OBJECTS
            '# INSIDE THE UPDATE PANEL CONTAINER IS THE CORE CONTROL ELEMENTS THAT HOLD THE UI ELEMENTS

            updatePanel_HKB_Login_Container = New UpdatePanel()
            With updatePanel_HKB_Login_Container
                ' The ID is prefixed with the control's own ID, so two instances on one page get
                ' distinct panel IDs; the other child controls follow the same scheme.
                .ID = Me.ID & "updatePanel_HKB_Login_Container"
                ' With ChildrenAsTriggers set, the submit button inside causes an async postback.
                ' In Always mode the panel is also re-rendered on every async postback of the
                ' page. Like any UpdatePanel, it needs a ScriptManager on the page.
                .ChildrenAsTriggers = True
                .UpdateMode = UpdatePanelUpdateMode.Always
            End With
            Me.Controls.Add(updatePanel_HKB_Login_Container)

            '########################################################################################################
            '# UPDATE PROGRESS ELEMENT FOR THE LOGIN UPDATE PANEL

            Dim updateProgress As New UpdateProgress
            With updateProgress
                .ID = Me.ID & "_UpdateProgress_Unified"
                ' The association means the progress template appears only while an async postback
                ' from the login panel is in progress, not for other update panels on the page.
                .AssociatedUpdatePanelID = updatePanel_HKB_Login_Container.ID

                Dim template As ITemplate

                ' These members are held by this control's own progress template, so another
                ' control that runs OnInit does not overwrite them.
                Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
                ' The script manager and type are handed over together with the colors and rm, all
                ' before the template is assigned to ProgressTemplate below.
                progressTemplate.cs = cs          'set script object
                progressTemplate.rsType = cstype  'set script type

                ' The color properties are read during Init, so values assigned to this control
                ' after OnInit do not reach the template.
                progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
                progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
                progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
                progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex

                progressTemplate.rm = rm ' set the resource manager

                template = progressTemplate
                .ProgressTemplate = template
            End With
            Me.Controls.Add(updateProgress)


            '# CONTAINER PANEL :: HOLDS THE LOGIN FORM TABLES

            panelContainer = New Panel()
            With panelContainer
                .ID = Me.ID & "_panel_HKB_Container"
                ' Copies the control's Visible value as it stands during Init.
                .Visible = Me.Visible
                ' Width.ToString gives the Unit in CSS form, for example 480px for a 480-pixel
                ' width, which is the form the style attribute needs.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            ' Controls added in code to an UpdatePanel go into its ContentTemplateContainer; that
            ' container's content is what gets replaced on an async refresh.
            updatePanel_HKB_Login_Container.ContentTemplateContainer.Controls.Add(panelContainer)

            Dim tbl_Container_Table As New Table
            With tbl_Container_Table
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Width
                ' Because Render does not write the control's outer tag, the inherited CssClass,
                ' ToolTip and BackColor reach the page only through this table.
                .CssClass = CssClass
                .ToolTip = ToolTip
                .BackColor = BackColor
            End With
            panelContainer.Controls.Add(tbl_Container_Table)

            '# container row for faux padding down from top

            Dim tbl_Container_Table_Padding_Row As New TableRow
            tbl_Container_Table.Controls.Add(tbl_Container_Table_Padding_Row)

            Dim tbl_Container_Table_Padding_Cell As New TableCell
            With tbl_Container_Table_Padding_Cell
                .Height = 50
                .Width = Width
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                ' A non-breaking space keeps the empty cell from collapsing in browsers that
                ' ignore height on empty cells.
                .Text = "&nbsp;"
            End With
            tbl_Container_Table_Padding_Row.Controls.Add(tbl_Container_Table_Padding_Cell)

            '# this will be a table that serves as the backdrop to the webcontrol and handles
            '# all shading and coloration that cannot be placed into the image.

            Dim tbl_Splash_Table As New Table
            With tbl_Splash_Table
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Attributes.Add("border", "0")
            End With
            ' Added to panelContainer after the padding table, so it renders below that table
            ' rather than nested inside it.
            panelContainer.Controls.Add(tbl_Splash_Table)

            '# CONTAINER ROW FOR CONTROL BACKDROP CELL

            Dim tbl_Splash_Table_Container_Row As New TableRow
            tbl_Splash_Table.Controls.Add(tbl_Splash_Table_Container_Row)

            Dim tbl_Splash_Table_Container_Row_Cell As New TableCell
            With tbl_Splash_Table_Container_Row_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "400px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                ' Top alignment keeps the image table at the top of the 400-pixel cell, while
                ' center text alignment combined with the table's auto side margins centers it
                ' horizontally.
                .VerticalAlign = VerticalAlign.Top
            End With
            tbl_Splash_Table_Container_Row.Controls.Add(tbl_Splash_Table_Container_Row_Cell)

            '# SPLASH INTERIOR TABLE :: HERE IS THE COMPLICATED TABLE THAT REFLECTS THE IMAGE WHICH IS 480PX WIDE BY 360
            '# PIXELS HIGH. WHAT HAPPENS AFTER THAT IS THAT THE TABLE'S COLOR PROPERTIES OVERLAY THE BASAL IMAGE.

            Dim tbl_Splash_Table_Container As New Table
            ' Sized 480 by 360 pixels to match the embedded background image, which the rows below
            ' overlay. The six rows' heights add up to 100 + 32 + 36 + 36 + 46 + 100 = 350 pixels,
            ' so the form stays within the image.
            With tbl_Splash_Table_Container
                .CellSpacing = 0
                .CellPadding = 0
                .Style.Add(HtmlTextWriterStyle.Width, "480px")
                .Style.Add(HtmlTextWriterStyle.Height, "360px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "100px auto")
                ' The image is served from the assembly through a web resource URL, so it must be
                ' embedded and declared with a WebResource attribute for that URL to return it.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(cstype, "HKB_Project.HKB_Splash_LoginScreen.png"))
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "left top")
                .Attributes.Add("border", "0")
            End With
            tbl_Splash_Table_Container_Row_Cell.Controls.Add(tbl_Splash_Table_Container)

            '##################################################################################################################################
            '# TOP ROW :: THIS IS A ROW SPACER

            ' row 0
            ' cell 0

            Dim tbl_Login_Form_Padding_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Login_Form_Padding_Row)

            '#############################################################################
            ' TOP CELL
            Dim tbl_Login_Form_Padding_Cell As New TableCell
            With tbl_Login_Form_Padding_Cell
                ' Spans both columns because the field rows below each have a label cell and an
                ' input cell; the header row and the bottom spacer span the same way.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "100px")
            End With
            tbl_Login_Form_Padding_Row.Controls.Add(tbl_Login_Form_Padding_Cell)


            '##################################################################################################################################
            '# SECOND ROW IS THE LOGIN FORM LABEL AND IS THE FIRST SEGMENT OF THE SPLASH CONTAINER TABLE (IN LINE WITH 0,0 FROM THE TOP LEFT)

            Dim tbl_Login_Form_Label_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Login_Form_Label_Row)


            '#############################################################################
            ' LOGIN FORM LABEL

            ' TOP CELL
            Dim tbl_Login_Form_Label_Cell As New TableCell
            With tbl_Login_Form_Label_Cell
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            tbl_Login_Form_Label_Row.Controls.Add(tbl_Login_Form_Label_Cell)

            ' NOTE :: ALWAYS INSERT LABEL IN TO CELL, NOT CELL IN TO LABEL
            ' LABEL ITSELF :: SHOWS THE LABEL
            lbl_Login_Form_Header_Label = New Label
            With lbl_Login_Form_Header_Label
                .ID = Me.ID & "_lbl_Login_Form_Header_Label"
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(120,120,120)")
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Trebuchet MS, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.2em")
                ' This is the initial prompt. After a failed login the Click handler replaces it
                ' with the failure text.
                .Text = "enter your secure credentials:"
            End With
            tbl_Login_Form_Label_Cell.Controls.Add(lbl_Login_Form_Header_Label)


            '##################################################################################################################################

            Dim tbl_Login_Form_LoginName_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Login_Form_LoginName_Row)

            Dim tbl_Login_Form_LoginName_Cell As New TableCell
            With tbl_Login_Form_LoginName_Cell
                ' Every two-cell row splits 30% for the label and 70% for the input, with labels
                ' right-aligned and inputs left-aligned, so each label sits next to its field.
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "36px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            tbl_Login_Form_LoginName_Row.Controls.Add(tbl_Login_Form_LoginName_Cell)

            '# LABEL ITSELF

            Dim lbl_Login_Form_LoginName_Label As New Label
            With lbl_Login_Form_LoginName_Label
                .ID = Me.ID & "_lbl_Login_Form_LoginName_Label"
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(120,120,120)")
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Trebuchet MS, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                .Text = "account code:"
            End With
            tbl_Login_Form_LoginName_Cell.Controls.Add(lbl_Login_Form_LoginName_Label)

            '# TEXTBOX :: FOR THE CREDENTIALS ISSUED BY THE CSP
            '# COLUMN 2
            Dim tbl_Login_Form_AccountName_TextField_Cell As New TableCell
            With tbl_Login_Form_AccountName_TextField_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "36px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            tbl_Login_Form_LoginName_Row.Controls.Add(tbl_Login_Form_AccountName_TextField_Cell)

            '# THE ACTUAL TEXTBOX ITSELF
            txt_Login_Form_AccountName_Field = New TextBox
            With txt_Login_Form_AccountName_Field
                .ID = Me.ID & "_txt_Login_Form_AccountName_Field"
                .TabIndex = 1
                .Style.Add(HtmlTextWriterStyle.Width, "84%")
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Trebuchet MS, Helvetica, sans-serif")

                ' Paint mode adds a grey border, the blur colors as inline style, and client
                ' handlers that swap colors on focus and blur; without it the box keeps browser
                ' defaults. The colors are placed inside single quotes in the handler script, so a
                ' color value must not contain a single quote.
                If TextBox_PaintMode = True Then
                    .Style.Add("border", "1px solid #BEBEBE")
                    .Style.Add(HtmlTextWriterStyle.Padding, "4px")
                    .Style.Add(HtmlTextWriterStyle.Padding, "4px")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, TextBox_BGColor_Blur)
                    .Style.Add(HtmlTextWriterStyle.Color, TextBox_FontColor_Blur)

                    ' With default settings this attribute reads focusColorSelectII(this,
                    ' 'rgb(255,255,255)', 'rgb(0,0,0)'); so the box turns white with black text
                    ' when focused.
                    .Attributes.Add("onFocus", "focusColorSelectII(this, '" & TextBox_BGColor_Focus & "', '" & TextBox_FontColor_Focus & "');")
                    ' Blur restores the same colors used for the starting inline style; with
                    ' defaults this is blurColorII(this, '#D9D7C5', 'rgb(0,0,0)');
                    .Attributes.Add("onBlur", "blurColorII(this, '" & TextBox_BGColor_Blur & "', '" & TextBox_FontColor_Blur & "');")

                End If
            End With
            tbl_Login_Form_AccountName_TextField_Cell.Controls.Add(txt_Login_Form_AccountName_Field)

            '# PASSWORD FIELD ( COMPLETE ROW )

            Dim tbl_Login_Form_Password_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Login_Form_Password_Row)

            Dim tbl_Login_Form_Password_Label_Cell As New TableCell
            With tbl_Login_Form_Password_Label_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "36px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            tbl_Login_Form_Password_Row.Controls.Add(tbl_Login_Form_Password_Label_Cell)

            Dim lbl_Login_Form_Password_Label As New Label
            With lbl_Login_Form_Password_Label
                .ID = Me.ID & "_lbl_Login_Form_Password_Label"
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Trebuchet MS, Helvetica, sans-serif")
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(120,120,120)")
                .Style.Add(HtmlTextWriterStyle.FontSize, "0.9em")
                .Text = "secure token:"
            End With
            tbl_Login_Form_Password_Label_Cell.Controls.Add(lbl_Login_Form_Password_Label)

            '# PASSWORD TEXTBOX
            '# COLUMN 2 : CELL  0

            Dim tbl_Login_Form_Password_TextField_Cell As New TableCell
            With tbl_Login_Form_Password_TextField_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "36px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
            End With
            tbl_Login_Form_Password_Row.Controls.Add(tbl_Login_Form_Password_TextField_Cell)

            '# THE ACTUAL TEXTBOX
            txt_Login_Form_Password_Field = New TextBox
            With txt_Login_Form_Password_Field
                .ID = Me.ID & "_txt_Login_Form_Password_Field"
                .TabIndex = 1
                ' Password mode renders an input of type password, and ASP.NET does not write its
                ' text back after a postback, so after a failed attempt the field comes back
                ' empty.
                .TextMode = TextBoxMode.Password
                .Style.Add(HtmlTextWriterStyle.Width, "84%")
                .Style.Add(HtmlTextWriterStyle.FontFamily, "Trebuchet MS, Helvetica, sans-serif")

                ' Same paint-mode block as the account box, so both fields start with the same
                ' colors and react the same way to focus.
                If TextBox_PaintMode = True Then

                    .Style.Add("border", "1px solid #BEBEBE")
                    .Style.Add(HtmlTextWriterStyle.Padding, "4px")
                    .Style.Add(HtmlTextWriterStyle.Padding, "4px")
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, TextBox_BGColor_Blur)
                    .Style.Add(HtmlTextWriterStyle.Color, TextBox_FontColor_Blur)

                    .Attributes.Add("onFocus", "focusColorSelectII(this, '" & TextBox_BGColor_Focus & "', '" & TextBox_FontColor_Focus & "');")
                    .Attributes.Add("onBlur", "blurColorII(this, '" & TextBox_BGColor_Blur & "', '" & TextBox_FontColor_Blur & "');")

                End If
            End With
            tbl_Login_Form_Password_TextField_Cell.Controls.Add(txt_Login_Form_Password_Field)

            '##################################################################################################################################
            '# FORM SUBMIT BUTTON
            '# COMPLETE ROW

            Dim tbl_Login_Form_Submit_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Login_Form_Submit_Row)

            Dim tbl_Login_Form_Submit_Label_Cell As New TableCell
            With tbl_Login_Form_Submit_Label_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                ' The submit row is taller than the field rows (46 against 36 pixels), which
                ' leaves room for the button height.
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
            End With
            tbl_Login_Form_Submit_Row.Controls.Add(tbl_Login_Form_Submit_Label_Cell)

            Dim tbl_Login_Form_Submit_Button_Cell As New TableCell
            With tbl_Login_Form_Submit_Button_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "46px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .VerticalAlign = VerticalAlign.Middle
            End With
            tbl_Login_Form_Submit_Row.Controls.Add(tbl_Login_Form_Submit_Button_Cell)

            Dim bt_Login_Form_Submit As New Button
            With bt_Login_Form_Submit
                .ID = Me.ID & "_bt_Login_Form_Submit"
                .CssClass = "submit_Button"
                .Text = "enter"
                ' The client function runs first. If it returns false, the browser cancels the
                ' postback and the server Click handler never runs.
                .OnClientClick = "return validate_HKB_login(this);"
                ' The handler is attached on every Init because the button is recreated on each
                ' request; without this line a click would post back but raise no server event.
                AddHandler .Click, AddressOf bt_Login_Form_Submit_Click
            End With
            tbl_Login_Form_Submit_Button_Cell.Controls.Add(bt_Login_Form_Submit)

            '# ROW 5 :: BOTTOM SPACER ROW FOR THE SPLASH TABLE

            Dim tbl_Splash_Bottom_Cell_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Splash_Bottom_Cell_Row)

            Dim tbl_Splash_Bottom_Cell As New TableCell
            With tbl_Splash_Bottom_Cell
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "100px")
            End With
            tbl_Splash_Bottom_Cell_Row.Controls.Add(tbl_Splash_Bottom_Cell)

            ' associate the submit button as the default button of the panel container
            panelContainer.DefaultButton = Me.ID & "_bt_Login_Form_Submit"

            ' LOAD THE REQUISITE JQUERY HELPERS FOR THE CONTROL
            ' THIS FUNCTION INSERTS HARD WIRED HIDDEN INPUT TEXTBOXES FOR 
            ' PASSING VALUES TO THE JQUERY CONTROLS
            module_jquery_helpers()

        End Sub


        ''' <summary>
        ''' Builds a full-page translucent overlay and a splash panel with a status label, and
        ''' registers a startup script that shows them in the browser. It adds its panels to
        ''' Me.Controls, so it must run while the child tree is being built.
        ''' </summary>
        Private Sub module_HKB_SplashScreen()

            ' initialize
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            ' ADD LIBRARIES REQUIRED FOR CONTROL TO RUN
            If Not cs.IsClientScriptIncludeRegistered(cstype, "jquery-1.8.2.min.js") Then
                ' Same jQuery and login script includes as in OnInit, checked by the same keys so
                ' the same script is not listed twice.
                cs.RegisterClientScriptInclude("jquery-1.8.2.min.js", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery-1.8.2.min.js"))
            End If

            If Not cs.IsClientScriptIncludeRegistered(cstype, "jquery.login.js") Then
                cs.RegisterClientScriptInclude("jquery.login.js", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery.login.js"))
            End If

            ' start the splash screen control and layer it under the display panels
            If Not cs.IsClientScriptIncludeRegistered(cstype, "HKB_SplashScreen") Then

                ' The script passes the literal ids set on the two panels below, so renaming
                ' either id requires changing this string too. The final True makes the manager
                ' wrap the call in script tags.
                cs.RegisterStartupScript(cstype, _
                                         "HKB_SplashScreen", _
                                         "modalShowSplashPanel('panel_HKB_Modal', " & _
                                         "'_panel_HKB_Splash');", _
                                         True)

            End If

            '# ADD LIBRARY REQUIRED TO MAKE THE TOOL TIP PANEL READY TO GO
            If Not cs.IsClientScriptIncludeRegistered(cstype, "toolTipWindows") Then
                ' The tooltip script is registered under the toolTipWindows key, the same key
                ' RenderDesignMode checks.
                cs.RegisterClientScriptInclude("toolTipWindows", cs.GetWebResourceUrl(cstype, "HKB_Project.toolTipWindow.js"))
            End If

            '# CREATE THE MODAL PARENT PANEL


            Dim panel_HKB_Modal As New Panel
            With panel_HKB_Modal
                ' The id is set as a raw attribute rather than through ID, so the rendered id is
                ' exactly panel_HKB_Modal with no naming-container prefix; the startup script uses
                ' that literal.
                .Attributes.Add("id", "panel_HKB_Modal")
                .CssClass = "HKB_Translucent"
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#404040")
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "100%")
                .Style.Add(HtmlTextWriterStyle.ZIndex, "999")
                .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                ' Both panels start hidden and are shown only by client script, so with script
                ' disabled neither panel appears.
                .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")
                .Style.Add(HtmlTextWriterStyle.Top, "0px")
                .Style.Add(HtmlTextWriterStyle.Left, "0px")
            End With
            Me.Controls.Add(panel_HKB_Modal)

            '# SPLASH SCREEN PANEL :: THIS PANEL WILL APPEAR AT FIRST AND AFTER A FEW SECONDS JQUERY WILL MAKE IT INVISIBLE

            Dim splash_Panel As New Panel
            With splash_Panel
                .CssClass = "HKB_Non_Translucent"
                .Attributes.Add("id", "_panel_HKB_Splash")
                ' The 480-pixel width matches the splash image and the table inside.
                .Style.Add(HtmlTextWriterStyle.Width, "480px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                ' A z-index of 1000 is one above the overlay's 999, so the splash panel sits over
                ' the dimmed page.
                .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")
                .Style.Add(HtmlTextWriterStyle.Top, "140px")
                .Style.Add(HtmlTextWriterStyle.Left, "140px")

            End With
            Me.Controls.Add(splash_Panel)


            '# ADD CONTENT TABLE TO THE SPLASH SCREEN PANEL
            Dim tbl_Splash_Table_Container As New Table
            With tbl_Splash_Table_Container
                .CellPadding = 0
                .CellSpacing = 0
                ' Width and height are set both as table properties and as inline style, giving
                ' 480 by 360 pixels either way.
                .Width = 480
                .Height = 360
                .Style.Add(HtmlTextWriterStyle.Width, "480px")
                .Style.Add(HtmlTextWriterStyle.Height, "360px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(cstype, "HKB_Project.HKB_Splash_LoginScreen.png"))
                .Style.Add("background-repeat", "no-repeat")
                ' The border comes from the control's own WebControl border properties, which
                ' otherwise have no effect because the outer tag is not rendered.
                .BorderColor = BorderColor
                .BorderStyle = BorderStyle
                .BorderWidth = BorderWidth
            End With
            splash_Panel.Controls.Add(tbl_Splash_Table_Container)

            ' add first status message row
            '# LOAD THE REQUISITE CELLS FOR INSERTING CONTROLS
            '# ROW
            Dim tbl_Splash_Row As New TableRow
            tbl_Splash_Table_Container.Controls.Add(tbl_Splash_Row)

            ' BOTTOM LEFT CELL
            Dim tbl_Splash_Cell As New TableCell
            With tbl_Splash_Cell
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "100%")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                ' The bottom and left padding place the status text in the lower-left area of the
                ' image, and the cell's bottom alignment keeps it there.
                .Style.Add(HtmlTextWriterStyle.Padding, "0px 0px 40px 20px")
                .VerticalAlign = VerticalAlign.Bottom
            End With
            tbl_Splash_Row.Controls.Add(tbl_Splash_Cell)

            ' LABEL
            lbl_SplashStatus = New Label
            With lbl_SplashStatus
                ' CssStyle_Text is empty unless set, in which case the label gets no class and
                ' relies only on the inline styles below.
                .CssClass = CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Style.Add(HtmlTextWriterStyle.PaddingBottom, "10px")
                .Style.Add(HtmlTextWriterStyle.Color, "rgb(255,255,255)")
                .Style.Add(HtmlTextWriterStyle.FontSize, "1.2em")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Text = "Welcome to the New HKB Project V2013"
            End With
            tbl_Splash_Cell.Controls.Add(lbl_SplashStatus)

        End Sub

        ''' <summary>
        ''' Called last in OnInit. Adds a hidden panel whose text boxes carry color values as their
        ''' text; because they are ordinary inputs inside the form, their values are also posted
        ''' back with it.
        ''' </summary>
        Private Sub module_jquery_helpers()

            ' NO UI CONTENT IN HERE JUST A FEW TEXTBOXES THAT ARE BEING USED TO RETAIN
            ' VARIABLES THAT ARE NECESSARY TO PASSING UI STYLING ELEMENTS (FOR THE CSS)
            ' THAT WOULD OTHERWISE BE COMPILED TO CSS.

            '# CREATE THE HELPERS AREA
            Dim panel_jquery_helpers As New Panel
            With panel_jquery_helpers
                ' The ID follows the control-ID-plus-suffix scheme, keeping the helper panel
                ' distinct for each instance.
                .ID = Me.ID & "_panel_jquery_helpers"
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.Display, "none")
            End With
            Me.Controls.Add(panel_jquery_helpers)


            ' layer a textbox into the panel to store the last focus field var
            ' this is placed in here to catch errors when the last field has focus
            ' after an error is relayed.
            Dim TextBox_Focus As New TextBox
            With TextBox_Focus
                ' The ID is built the same way as the form fields, so each control instance has
                ' its own focus helper box.
                .ID = Me.ID & "_txt_Focus_Field"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                ' Seeded with the blur background color, the same value used for the fields'
                ' starting style.
                .Text = TextBox_BGColor_Blur
            End With
            panel_jquery_helpers.Controls.Add(TextBox_Focus)

            '# THIS TEXT BOX IS APPENDED TO QUIETLY COMMUNICATE VALUES INTO JQUERY TO PLACE IN
            '# DON'T DELETE

            ' layer a textbox into the panel to store the background color 
            ' code for the Error Background (mimicking the cssproperty)
            Dim TextBox_Error_Background_Color As New TextBox
            With TextBox_Error_Background_Color
                .ID = Me.ID & "_txt_Error_Field"
                .Style.Add(HtmlTextWriterStyle.Display, "none")
                ' Carries the error background color; with defaults the box text is #FFCCCC.
                .Text = TextBox_BGColor_Error
            End With
            panel_jquery_helpers.Controls.Add(TextBox_Error_Background_Color)

        End Sub

        ''' <summary>
        ''' Called from Render when there is no HttpContext. It rebuilds rm and ci with the same
        ''' mapping as OnInit, adds a comment literal to Controls and registers a different script
        ''' set; it does not itself write to the writer it receives.
        ''' </summary>
        Private Sub RenderDesignMode(ByVal writer As HtmlTextWriter)

            '# DESIGNMODE :: THE GREAT UNKNOWN...

            ' clear the controls in the control collection
            ' so as to not trample the scripts in there.
            ' this is very important for the control. Will not work 
            ' if the controls are not cleared

            Me.Controls.Clear()

            ' create print literal
            Dim ltrl_Print As New LiteralControl
            ' Reads Page.ClientScript for the same script registration calls that OnInit makes at
            ' run time.
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim cstype As Type = Me.GetType

            Select Case Localization
                Case HKB_Login_Control._Localization.English
                    ' Same language-to-resource mapping as in OnInit, so both paths pick identical
                    ' resource sets and cultures.
                    rm = New ResourceManager("HKB_Project.labels_en", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("en-US")
                Case HKB_Login_Control._Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("fr-CA")
                Case HKB_Login_Control._Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", Assembly.GetExecutingAssembly())
                    ci = New CultureInfo("es-MX")
            End Select

            ' PRINT NOTE IN WEB PAGE
            ltrl_Print.Text = "<!-- cyneVik HKB Project Login V2013 for ASP.NET -->" & ControlChars.CrLf
            ' The literal goes into the freshly cleared Controls collection, so it is the only
            ' child left after this routine.
            Me.Controls.Add(ltrl_Print)

            ' TOOLTIP SHIFTED TO THE MODAL LOGIN PAGE

            If Not cs.IsClientScriptIncludeRegistered(cstype, "colorSwap") Then
                ' The design-time path registers colorSwap, jQuery 1.4.1 and the tooltip script
                ' under their own keys, which differ from the keys used in OnInit.
                cs.RegisterClientScriptInclude("colorSwap", cs.GetWebResourceUrl(cstype, "HKB_Project.colorSwap.js"))
            End If

            If Not cs.IsClientScriptIncludeRegistered(cstype, "jQuery141") Then
                cs.RegisterClientScriptInclude("jQuery141", cs.GetWebResourceUrl(cstype, "HKB_Project.jquery-1.4.1.min.js"))
            End If

            If Not cs.IsClientScriptIncludeRegistered(cstype, "toolTipWindows") Then
                cs.RegisterClientScriptInclude("toolTipWindows", cs.GetWebResourceUrl(cstype, "HKB_Project.toolTipWindow.js"))
            End If

        End Sub


        '#######################################################################
        '# EVENT HANDLING
        '# SET THE INITIAL FOCUS ON THE LOGIN FORM

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)

            ' Script manager and type are obtained here but no script is registered in this
            ' handler.
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim csType As Type = Me.GetType

            If (Page.IsPostBack = False) Then

                ' Focus only on the first request. Focus makes the page emit script that puts the
                ' cursor in the account box after loading; on postbacks the cursor is left where
                ' the user had it.
                txt_Login_Form_AccountName_Field.Focus()

            End If

        End Sub

        Protected Sub bt_Login_Form_Submit_Click(sender As Object, e As EventArgs)

            ' GOAL OF THE SUBMIT BUTTON
            ' SET SESSION VARIABLES
            ' REDIRECT TO MAIN PAGE

            If (Page.IsPostBack) Then

                ' Trim removes surrounding whitespace before filtering and the credential check,
                ' so "  abc " is checked and stored as "abc".
                Dim m_Q1 As String = txt_Login_Form_AccountName_Field.Text.Trim     ' request_UserName
                ' The password is trimmed the same way, so leading or trailing spaces typed into
                ' the token field are not part of the value checked.
                Dim m_Q2 As String = txt_Login_Form_Password_Field.Text.Trim     ' request_MasterPassword

                Dim m_Q1_Filtered As String
                Dim m_Q2_Filtered As String

                ' Removes script blocks case-insensitively and non-greedily. For
                ' "ab<script>x</script>cd", "<script.*?>" matches "<script>", "[\s\S]*?" matches
                ' "x" and "</.*?script>" matches "</script>", leaving "abcd". Text without such a
                ' block passes through unchanged.
                m_Q1_Filtered = Regex.Replace(m_Q1, "<script.*?>[\s\S]*?</.*?script>", "", RegexOptions.IgnoreCase)
                m_Q2_Filtered = Regex.Replace(m_Q2, "<script.*?>[\s\S]*?</.*?script>", "", RegexOptions.IgnoreCase)

                Dim submitStatus As Integer = 0
                ' The status codes are 0 for accepted, 1 for rejected credentials and 2 for
                ' incomplete setup. Any other value matches no Case below and leaves the page as
                ' it was.
                submitStatus = verify_Credentials(m_Q1_Filtered, m_Q2_Filtered)

                ' Only the accepted case leaves the page; both failure cases change the header
                ' label, which reaches the browser through the UpdatePanel refresh.
                Select Case submitStatus
                    Case (0)

                        ' redirect to the main page 
                        ' set the relevant session variables
                        HttpContext.Current.Session.Add("HKB_Login", True)
                        ' HKB_Login marks the session as logged in, and HKB_Q1 keeps the filtered
                        ' account code, not the raw entry. Session.Add replaces any existing
                        ' values under these keys.
                        HttpContext.Current.Session.Add("HKB_Q1", m_Q1_Filtered)
                        ' The relative URL resolves against the current page's folder. Redirect
                        ' ends the response here, so nothing after this line in the handler runs.
                        HttpContext.Current.Response.Redirect("HKB_Dashboard.aspx")

                    Case (1)
                        ' TRANSMIT ERROR PROBLEM WITH CREDENTIALS
                        ' INVALID CREDENTIALS
                        lbl_Login_Form_Header_Label.Text = "your credentials are not valid for access"

                    Case (2)
                        ' SYSTEM NOT SETUP FOR CLIENT PROBLEM
                        ' INITIALIZE SYSTEM
                        lbl_Login_Form_Header_Label.Text = "hkb project setup is not complete"

                End Select

            End If

        End Sub

#End Region

        ''' <summary>
        ''' Starts the result at 2, then returns whatever submit_Login gives.
        ''' check_Files_And_Folders runs first on every attempt; if either call throws, the
        ''' exception propagates through the Click handler, with no status code returned.
        ''' </summary>
        Private Function verify_Credentials(ByVal m_Q1 As String, ByVal m_Q2 As String) As Integer

            ' INITIALIZE AT SYSTEM NOT SETUP

            verify_Credentials = 2

            ' INITIALIZE CLIENT SUBCLASS
            Dim credentialLogin As HKB_Credentials_Class
            credentialLogin = New HKB_Credentials_Class

            ' CHECK BASE FILE SYSTEM
            credentialLogin.check_Files_And_Folders()

            ' SUBMIT FORM CODE
            verify_Credentials = credentialLogin.submit_Login(m_Q1, m_Q2)

        End Function


    End Class

End Namespace
