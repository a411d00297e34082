' Builds a localized, AJAX-enabled dashboard web control. During OnInit it clears its children,
' picks a resource set and culture from Localization, registers embedded script includes and a
' stylesheet link, then nests an UpdatePanel, an UpdateProgress, a bordered Panel and a table
' holding a linked header image. The dashboard sections come from the module_HKB_* calls, which
' run after the shared updatePanel_HKB_Container and panelContainer fields have been assigned.
' Render writes the tree through RenderContents when an HTTP context exists; otherwise
' RenderDesignMode rebuilds a similar tree, with its own script set and link target, and then
' renders it.
#Region "IMPORTS"
Imports System
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Namespace HKB_Project.cyneVik
<System.ComponentModel.DefaultProperty("Text"), ToolboxData("<{0}:HKB_Landing_Control runat=server></{0}:HKB_Landing_Control>")>
Partial Public Class HKB_Landing_Report
    Inherits WebControls.WebControl

#Region "LOCALS"
    ''' <summary>
    ''' Set by the Localization Select Case and handed to the progress template; if Localization
    ''' matches none of the three cases it keeps its earlier value, which is Nothing on a new
    ''' instance.
    ''' </summary>
    Dim rm As ResourceManager
    ''' <summary>
    ''' Paired with rm in the same Select Case, so English gives en-US, Française gives fr-CA and
    ''' Español gives es-MX.
    ''' </summary>
    Dim ci As CultureInfo
#End Region

#Region "CONTROLS"
#Region "INITIALIZE"

#End Region
#End Region

#Region "RENDER"
#Region "DESIGN MODE"
    ''' <summary>
    ''' With a live Context the children built in OnInit are written as they are; only a Nothing
    ''' Context sends control to RenderDesignMode, which builds a tree first.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If Me.Context IsNot Nothing Then
            Me.RenderContents(writer)
        Else
            Me.RenderDesignMode(writer)
        End If
    End Sub
#End Region

#Region "PRODUCTION MODE"
    ''' <summary>
    ''' Repeats the OnInit construction at render time, with a different script set and a logo link
    ''' to HKB_Admin.aspx, and then writes the result; Controls.Clear first drops any children left
    ''' from an earlier pass.
    ''' </summary>
    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)
        Me.Controls.Clear()

        '/*** Localization ***/
        Select Case Localization
            ' Each base name points at embedded resources in this assembly, e.g. English reads
            ' HKB_Project.labels_en; the ResourceManager only looks a string up when one is
            ' requested.
            Case _Localization.English
                rm = New ResourceManager("HKB_Project.labels_en", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("en-US")
            Case _Localization.Française
                rm = New ResourceManager("HKB_Project.labels_fr", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("fr-CA")
            Case _Localization.Español
                rm = New ResourceManager("HKB_Project.labels_es", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("es-MX")
        End Select

        '/*** DEBUGING CONTENT ***/
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim rsType As Type = Me.GetType

        Dim Debug_Message As New LiteralControl
        Debug_Message.Text = "<!-- cyneVik HKB Project Administrator Dashboard V2013 for ASP.NET -->" & vbCrLf
        Me.Controls.Add(Debug_Message)

        ' Each include is keyed by this control's type plus a name, so several instances on one
        ' page emit only one script tag per key.
        If Not cs.IsClientScriptIncludeRegistered(rsType, "colorSwap") Then
            cs.RegisterClientScriptInclude("colorSwap", cs.GetWebResourceUrl(rsType, "HKB_Project.colorSwap.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "jQuery141") Then
            cs.RegisterClientScriptInclude("jQuery141", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery-1.4.1.min.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "toolTipWindows") Then
            cs.RegisterClientScriptInclude("toolTipWindows", cs.GetWebResourceUrl(rsType, "HKB_Project.toolTipWindow.js"))
        End If

        ' The splash runs only when the session already holds SplashScreen as False; the flag is
        ' set to True first, so later passes in the same session skip it until something sets it
        ' back to False.
        If Me.Context IsNot Nothing AndAlso Me.Context.Session("SplashScreen") IsNot Nothing Then
            If Me.Context.Session("SplashScreen") = False Then
                Me.Context.Session.Add("SplashScreen", True)
                Call module_HKB_SplashScreen()
            End If
        End If

        Dim HKB_Style As New HtmlControls.HtmlLink
        With HKB_Style
            .ID = "HKB_Style"
            .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
            .Attributes.Add("type", "text/css")
            .Attributes.Add("rel", "stylesheet")
        End With

        ' Page.Header is only available when the page's head element runs at the server.
        Page.Header.Controls.Add(HKB_Style)

        updatePanel_HKB_Container = New UpdatePanel
        With updatePanel_HKB_Container
            ' IDs are built from this control's ID, e.g. ID "Landing1" gives
            ' "Landing1updatePanel_HKB_Container", with no separator, while the progress and panel
            ' IDs add an underscore.
            .ID = Me.ID & "updatePanel_HKB_Container"
            .ChildrenAsTriggers = True
            .UpdateMode = UpdatePanelUpdateMode.Always
        End With
        Me.Controls.Add(updatePanel_HKB_Container)

        Dim UPRO_Control_Progress_Generic As New UpdateProgress
        With UPRO_Control_Progress_Generic
            .ID = Me.ID & "_UpdateProgress_Unified"
            ' Links the progress indicator to the panel above, so its ID must already be set at
            ' this point.
            .AssociatedUpdatePanelID = updatePanel_HKB_Container.ID
            ' The template's settings are set on its own instance, as in OnInit.
            Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
            progressTemplate.cs = cs
            progressTemplate.rsType = rsType
            progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
            progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
            progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
            progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex
            progressTemplate.rm = rm
            .ProgressTemplate = progressTemplate
        End With
        Me.Controls.Add(UPRO_Control_Progress_Generic)

        panelContainer = New Panel
        With panelContainer
            .ID = Me.ID & "_panel_HKB_Container"
            ' Copies this control's Visible value onto the inner panel, so hiding the control
            ' hides the bordered container too.
            .Visible = Me.Visible
            ' Unit.ToString gives the CSS form, e.g. a Width of 850px becomes "850px"; an empty
            ' Unit gives an empty string.
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        updatePanel_HKB_Container.ContentTemplateContainer.Controls.Add(panelContainer)

        Dim report_data_container As New WebControls.Table
        With report_data_container
            .CellPadding = 0
            .CellSpacing = 0
            ' Here the table uses its Width property, whereas OnInit sets a width style and a
            ' border attribute instead.
            .Width = Me.Width
            .CssClass = Me.CssClass
            .ToolTip = Me.ToolTip
            .BackColor = Me.BackColor
        End With
        panelContainer.Controls.Add(report_data_container)

        Dim tr_HKB_Header_Logo_Container As New WebControls.TableRow
        report_data_container.Controls.Add(tr_HKB_Header_Logo_Container)

        Dim td_HKB_Header_Logo_Container As New WebControls.TableCell
        With td_HKB_Header_Logo_Container
            .Style.Add(HtmlTextWriterStyle.Height, "50px")
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
        End With
        tr_HKB_Header_Logo_Container.Controls.Add(td_HKB_Header_Logo_Container)


        Dim HKB_Header_Logo As New WebControls.HyperLink
        With HKB_Header_Logo
            ' The header image is an embedded resource, so its URL comes from the page's web
            ' resource handler rather than a file path.
            .ImageUrl = cs.GetWebResourceUrl(rsType, "HKB_Project.HKB_Header_850x50.png")
            .NavigateUrl = "/cyneVik/HKB/HKB_Admin.aspx"
        End With
        td_HKB_Header_Logo_Container.Controls.Add(HKB_Header_Logo)


        ' These run after updatePanel_HKB_Container and panelContainer are assigned, so during
        ' these calls both fields refer to the controls just created here.
        Call module_HKB_MainMenu()

        Call module_HKB_Dashboard_Graphs()

        ' Writes the children assembled above; nothing is rendered for them before this call.
        Me.RenderContents(writer)
    End Sub
#End Region
#End Region

#Region "PAGE INITIALIZE"

    ''' <summary>
    ''' Building the tree in OnInit adds the children before view state is loaded and postback
    ''' events are raised, so they take part in both; MyBase.OnInit runs first so the Init event
    ''' fires before the children exist.
    ''' </summary>
    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        '/*** demonstration gets repeated, things get messy, so we clear it and then add it back ***/
        Me.Controls.Clear()

        '/*** Localization ***/
        Select Case Localization
            Case _Localization.English
                rm = New ResourceManager("HKB_Project.labels_en", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("en-US")
            Case _Localization.Française
                rm = New ResourceManager("HKB_Project.labels_fr", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("fr-CA")
            Case _Localization.Español
                rm = New ResourceManager("HKB_Project.labels_es", Assembly.GetExecutingAssembly())
                ci = New CultureInfo("es-MX")
        End Select

        '/*** DEBUGING CONTENT ***/
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim rsType As Type = Me.GetType

        Dim Debug_Message As New LiteralControl
        Debug_Message.Text = "<!-- cyneVik HKB Project Landings Dashboard V2013 for ASP.NET -->" & vbCrLf
        Me.Controls.Add(Debug_Message)

        ' Keys here are the script file names, which differ from the keys used in
        ' RenderDesignMode, so the two paths never find each other's registrations.
        If Not cs.IsClientScriptIncludeRegistered(rsType, "jquery-1.8.2.min.js") Then
            cs.RegisterClientScriptInclude("jquery-1.8.2.min.js", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery-1.8.2.min.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "jquery.landings.js") Then
            cs.RegisterClientScriptInclude("jquery.landings.js", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.landings.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "jquery.simplemodal.js") Then
            cs.RegisterClientScriptInclude("jquery.simplemodal.js", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.simplemodal.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "jquery.colorswap.js") Then
            cs.RegisterClientScriptInclude("jquery.colorswap.js", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.colorswap.js"))
        End If

        If Not cs.IsClientScriptIncludeRegistered(rsType, "jquery.splash.js") Then
            cs.RegisterClientScriptInclude("jquery.splash.js", cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.splash.js"))
        End If

        ' Reverse of the render path: a missing flag is stored as True and no splash is built; the
        ' splash is built only when the flag already exists and equals False, and this branch does
        ' not change the flag.
        If Not System.Web.HttpContext.Current.Session("HKB_SplashScreen") Is Nothing Then
            If System.Web.HttpContext.Current.Session("HKB_SplashScreen") = False Then
                Call module_HKB_SplashScreen()
            End If
        Else
            System.Web.HttpContext.Current.Session.Add("HKB_SplashScreen", True)
        End If

        Dim HKB_Style As New HtmlControls.HtmlLink
        With HKB_Style
            .ID = "HKB_Style"
            .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
            .Attributes.Add("type", "text/css")
            .Attributes.Add("rel", "stylesheet")
        End With

        Page.Header.Controls.Add(HKB_Style)

        ' Assigned to the shared field, not a local, so the module calls below can reach the
        ' update panel created in this pass.
        updatePanel_HKB_Container = New UpdatePanel
        With updatePanel_HKB_Container
            .ID = Me.ID & "updatePanel_HKB_Container"
            .ChildrenAsTriggers = True
            .UpdateMode = UpdatePanelUpdateMode.Always
        End With
        Me.Controls.Add(updatePanel_HKB_Container)

        Dim UPRO_Control_Progress_Generic As New UpdateProgress
        With UPRO_Control_Progress_Generic
            .ID = Me.ID & "_UpdateProgress_Unified"
            ' Must be set after the update panel's ID, which is built from Me.ID; a different
            ' Me.ID yields a different association.
            .AssociatedUpdatePanelID = updatePanel_HKB_Container.ID
            ' These members are set on this control's own template instance, so they hold this
            ' control's values whatever other pages run at the same time.
            Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
            progressTemplate.cs = cs
            progressTemplate.rsType = rsType
            progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
            progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
            progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
            progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex
            progressTemplate.rm = rm
            .ProgressTemplate = progressTemplate
        End With
        Me.Controls.Add(UPRO_Control_Progress_Generic)

        panelContainer = New Panel
        With panelContainer
            .ID = Me.ID & "_panel_HKB_Container"
            .Visible = Me.Visible
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
            .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
            .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
        End With
        updatePanel_HKB_Container.ContentTemplateContainer.Controls.Add(panelContainer)

        Dim report_data_container As New WebControls.Table
        With report_data_container
            .CellPadding = 0
            .CellSpacing = 0
            ' The width goes in as an inline style, and the border attribute set to 0 suppresses
            ' the table's own border inside the bordered panel.
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            .CssClass = Me.CssClass
            .ToolTip = Me.ToolTip
            .BackColor = Me.BackColor
            .Attributes.Add("border", "0")
        End With
        panelContainer.Controls.Add(report_data_container)

        Dim tr_HKB_Header_Logo_Container As New WebControls.TableRow
        report_data_container.Controls.Add(tr_HKB_Header_Logo_Container)

        Dim td_HKB_Header_Logo_Container As New WebControls.TableCell
        With td_HKB_Header_Logo_Container
            .Style.Add(HtmlTextWriterStyle.Height, "50px")
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
        End With
        tr_HKB_Header_Logo_Container.Controls.Add(td_HKB_Header_Logo_Container)


        Dim HKB_Header_Logo As New WebControls.HyperLink
        With HKB_Header_Logo
            .ImageUrl = cs.GetWebResourceUrl(rsType, "HKB_Project.HKB_Header_850x50.png")
            ' Unlike the render path, the logo links to the dashboard page and carries a fixed
            ' English tooltip that does not go through rm.
            .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
            .ToolTip = "HKB Project Dashboard"
        End With
        td_HKB_Header_Logo_Container.Controls.Add(HKB_Header_Logo)

        ' Called in this order after the header row exists, each with the same shared container
        ' fields; reports and the help modal are added here but not on the render path.
        Call module_HKB_MainMenu()

        Call module_HKB_Dashboard_Graphs()

        Call module_HKB_Dashboard_Reports()

        Call module_HKB_Modal_Help()


    End Sub

#End Region

End Class
End Namespace
