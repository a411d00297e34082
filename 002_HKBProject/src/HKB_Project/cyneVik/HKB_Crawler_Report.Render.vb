' Builds and renders the crawler report web control as a tree of child controls. OnInit runs on
' every request: it picks the label resources and culture from Localization, registers the jQuery
' scripts and stylesheet, then nests an UpdatePanel, its progress indicator, the outer
' panelContainer and a header table before the module builders append their parts. Render writes
' only that child tree. On the design surface, where Context is Nothing, RenderDesignMode builds a
' smaller tree with no UpdatePanel and renders it straight away.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Resources
Imports System.Globalization
Imports AjaxControlToolkit
Imports System.Data.SqlClient

Namespace HKB_Project.cyneVik
    <DefaultProperty("Text"), _
     ToolboxData("<{0}:HKB_Crawler_Control runat=server></{0}:HKB_Crawler_Control>")> _
    Partial Public Class HKB_Crawler_Report
        Inherits WebControl

        ''' <summary>
        ''' Set together with ci by the Select Case in OnInit; rm is also handed to the progress
        ''' template. If Localization matches none of the three cases, both keep the value they had,
        ''' which is Nothing on a new instance.
        ''' </summary>
        Private rm As ResourceManager
        Private ci As CultureInfo

        Dim UpdateProgress_HKB_Container_Graph As UpdateProgress

        Dim updatePanel_HKB_Container_Report As UpdatePanel
        Dim UpdateProgress_HKB_Container_Report As UpdateProgress

        Dim updatePanel_HKB_Container As UpdatePanel

        Dim panel_CrawlerReport_ALL_ByName As Panel
        Dim panel_CrawlerReport_Ask_ByName As Panel
        Dim panel_CrawlerReport_Bing_ByName As Panel
        Dim panel_CrawlerReport_Google_ByName As Panel
        Dim panel_CrawlerReport_Yahoo_ByName As Panel
        Dim panel_CrawlerReport_7DayReport As Panel
        Dim td_CR_SBN_ALL_Report_Container As TableCell
        Dim td_CR_SBN_ASK_Report_Container As TableCell
        Dim td_CR_SBN_BING_Report_Container As TableCell
        Dim td_CR_SBN_GOOGLE_Report_Container As TableCell
        Dim td_CR_SBN_YAHOO_Report_Container As TableCell

        Dim td_CR_VJ_7Day_Report_Container As TableCell
        Dim td_HKB_CR_RobotsTxt_Report_Container As TableCell
        Dim td_HKB_CR_Sitemap_Report_Container As TableCell


        Dim panel_HKB_RobotsTxt As Panel
        Dim panel_HKB_SitemapXml As Panel
        Dim lit_RobotsTxt As LiteralControl
        Dim lit_SitemapXml As LiteralControl

        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            ' RenderContents is called in both branches instead of MyBase.Render, so the
            ' WebControl's own outer tag is never written and only the child controls reach the
            ' page.
            If (Not Context Is Nothing) Then
                ' The control is executing on the server so render normally.
                RenderContents(writer)
            Else
                ' The control is executing in design mode.
                RenderDesignMode(writer)
            End If

        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            ' Calling the base first raises the Init event before the child tree is built.
            MyBase.OnInit(e)
            ' The tree is rebuilt from nothing on every request. Building it during Init means the
            ' dynamic controls exist before view state and postback data are loaded, so their
            ' state and events come back on postback.
            Controls.Clear()

            ' rsType makes GetWebResourceUrl look up the embedded scripts and header image in the
            ' assembly that holds this control's type.
            Dim my_cs As ClientScriptManager = Page.ClientScript
            Dim rsType As Type = Me.GetType()

            'setup localization
            Select Case Localization
                ' For example, Localization = Español loads the labels_es resources from this
                ' assembly and uses the es-MX culture.
                Case _Localization.English
                    rm = New ResourceManager("HKB_Project.labels_en", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("en-US")
                Case _Localization.Française
                    rm = New ResourceManager("HKB_Project.labels_fr", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("fr-CA")
                Case _Localization.Español
                    rm = New ResourceManager("HKB_Project.labels_es", System.Reflection.Assembly.GetExecutingAssembly)
                    ci = New CultureInfo("es-MX")
            End Select

            'setup client-side integration
            If Not (my_cs.IsClientScriptIncludeRegistered(rsType, "jquery-1.8.2.min.js")) Then
                ' Each script is keyed by its file name so a repeated registration does not add a
                ' second include. jQuery is registered first so its include comes before the
                ' plugin scripts that follow.
                my_cs.RegisterClientScriptInclude("jquery-1.8.2.min.js", my_cs.GetWebResourceUrl(rsType, "HKB_Project.jquery-1.8.2.min.js"))
            End If

            If Not (my_cs.IsClientScriptIncludeRegistered(rsType, "jquery.crawlers.js")) Then
                my_cs.RegisterClientScriptInclude("jquery.crawlers.js", my_cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.crawlers.js"))
            End If

            If Not (my_cs.IsClientScriptIncludeRegistered(rsType, "jquery.simplemodal.js")) Then
                my_cs.RegisterClientScriptInclude("jquery.simplemodal.js", my_cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.simplemodal.js"))
            End If

            If Not (my_cs.IsClientScriptIncludeRegistered(rsType, "jquery.colorswap.js")) Then
                my_cs.RegisterClientScriptInclude("jquery.colorswap.js", my_cs.GetWebResourceUrl(rsType, "HKB_Project.jquery.colorswap.js"))
            End If

            'setup base-level CSS
            Dim myCSS As New HtmlLink
            With myCSS
                .ID = "HKB_Style"
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With
            Page.Header.Controls.Add(myCSS)

            'begin building my control
            Dim commentControl As New LiteralControl
            ' Added first, so the marker comment is written ahead of the UpdatePanel markup.
            commentControl.Text = "<!-- cyneVik HKB Project Crawler Dashboard V2013 for ASP.NET -->" & vbCrLf
            Controls.Add(commentControl)

            'setup containers 
            updatePanel_HKB_Container = New UpdatePanel
            With updatePanel_HKB_Container
                ' Every child ID is prefixed with this control's ID so that two instances on one
                ' page get distinct IDs. With no ID set, only the suffix remains.
                .ID = Me.ID & "_updatePanel_HKB_Container"
                .ChildrenAsTriggers = True
                ' Always: the graph and report panels inside it refresh within its own markup, which
                ' is lost unless this panel refreshes too. An UpdatePanel also needs a ScriptManager
                ' on the page.
                .UpdateMode = UpdatePanelUpdateMode.Always
            End With
            Controls.Add(updatePanel_HKB_Container)

            Dim UpdateProgress_Unified As New UpdateProgress
            With UpdateProgress_Unified
                .ID = Me.ID & "_UpdateProgress_Unified"
                ' Links the progress indicator to async postbacks of the container panel, so it
                ' shows while that panel refreshes.
                .AssociatedUpdatePanelID = updatePanel_HKB_Container.ID
                ' These are set on this control's own template instance, so a page that runs at
                ' the same time cannot change them.
                Dim progressTemplate As New HKB_Modal_ProgressIndicator_Template
                progressTemplate.cs = my_cs
                progressTemplate.rsType = rsType
                progressTemplate.Modal_Progress_BorderColor = Modal_Progress_BorderColor
                progressTemplate.Modal_Progress_BGColor = Modal_Progress_BGColor
                progressTemplate.Modal_Progress_FontColor = Modal_Progress_FontColor
                progressTemplate.Modal_Progress_ZIndex = Modal_Progress_ZIndex
                progressTemplate.rm = rm
                .ProgressTemplate = progressTemplate
            End With
            Controls.Add(UpdateProgress_Unified)

            ' Placed in the ContentTemplateContainer so that everything appended under
            ' panelContainer is redrawn on each partial postback. It copies this control's Visible
            ' and Width; for example, a Width of 850px becomes the style width "850px".
            panelContainer = New Panel
            With panelContainer
                .ID = Me.ID & "_panel_HKB_Container"
                .Visible = Visible
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            updatePanel_HKB_Container.ContentTemplateContainer.Controls.Add(panelContainer)

            ' The table takes this control's CssClass, ToolTip and BackColor. Because Render never
            ' writes the control's own tag, these would otherwise not appear on the page.
            Dim table_HKB_Container As New Table
            With table_HKB_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .CssClass = CssClass
                .ToolTip = ToolTip
                .BackColor = BackColor
            End With
            panelContainer.Controls.Add(table_HKB_Container)

            Dim tr_HKB_Container As New TableRow
            table_HKB_Container.Controls.Add(tr_HKB_Container)
            Dim td_HKB_Header_Image As New TableCell
            With td_HKB_Header_Image
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            End With
            tr_HKB_Container.Controls.Add(td_HKB_Header_Image)
            ' A HyperLink with ImageUrl set renders as an anchor around an img, so the header
            ' picture from the embedded resource is the link to the dashboard page.
            Dim hyperlink_cyneVikLink As New HyperLink
            With hyperlink_cyneVikLink
                .ImageUrl = my_cs.GetWebResourceUrl(rsType, "HKB_Project.HKB_Header_850x50.png")
                .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
                .ToolTip = "HKB Project Administrator Dashboard"
            End With
            td_HKB_Header_Image.Controls.Add(hyperlink_cyneVikLink)

            'build modules
            module_HKB_MainMenu()
            module_HKB_Dashboard_Graphs()
            module_HKB_Dashboard_Reports()
            module_Modal_Help()
        End Sub

        Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)
            ' Clearing here discards any tree from a previous render, so each design-time render
            ' starts empty.
            Me.Controls.Clear()

            Dim my_cs As ClientScriptManager = Page.ClientScript
            Dim rsType As Type = Me.GetType()

            Dim myCSS As New HtmlLink
            With myCSS
                .ID = "HKB_Style"
                .Attributes.Add("href", "~/cyneVik/HKB/Css/HKB.css")
                .Attributes.Add("type", "text/css")
                .Attributes.Add("rel", "stylesheet")
            End With

            Dim commentControl As New LiteralControl
            commentControl.Text = "<!-- cyneVik HKB Project Dashboard V1.1 for ASP.NET -->" & vbCrLf
            Controls.Add(commentControl)

            ' The id is written as a raw attribute with the suffix _panel_HKB_Dashboard rather
            ' than through ID, and the panel goes directly into Controls because no UpdatePanel is
            ' built in this mode.
            panelContainer = New Panel
            With panelContainer
                .Attributes.Add("id", Me.ID & "_panel_HKB_Dashboard")
                .Visible = Visible
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .Style.Add(HtmlTextWriterStyle.BorderColor, "black")
                .Style.Add(HtmlTextWriterStyle.BorderStyle, "solid")
                .Style.Add(HtmlTextWriterStyle.BorderWidth, "1px")
            End With
            Controls.Add(panelContainer)

            Dim table_HKB_Container As New Table
            With table_HKB_Container
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .CssClass = CssClass
                .ToolTip = ToolTip
                .BackColor = BackColor
            End With
            panelContainer.Controls.Add(table_HKB_Container)

            Dim tr_HKB_Container As New TableRow
            table_HKB_Container.Controls.Add(tr_HKB_Container)
            Dim td_HKB_Header_Image As New TableCell
            With td_HKB_Header_Image
                ' Here the header cell is 100% wide instead of taking this control's Width as it
                ' does in OnInit.
                .Style.Add(HtmlTextWriterStyle.Width, "100%")
                .Style.Add(HtmlTextWriterStyle.Height, "50px")
            End With
            tr_HKB_Container.Controls.Add(td_HKB_Header_Image)
            Dim cyneVikLink As New HyperLink
            With cyneVikLink
                .ImageUrl = my_cs.GetWebResourceUrl(rsType, "HKB_Project.HKB_Header_850x50.png")
                .NavigateUrl = "/cyneVik/HKB/HKB_Dashboard.aspx"
            End With
            td_HKB_Header_Image.Controls.Add(cyneVikLink)

            ' Only the menu and graphs are built for the designer; no reports or help modal are
            ' added.
            module_HKB_MainMenu()
            module_HKB_Dashboard_Graphs()
            ' Writes the tree just built, using the same RenderContents path as a live request.
            RenderContents(writer)
        End Sub

    End Class
End Namespace
