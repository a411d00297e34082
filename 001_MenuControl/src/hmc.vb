' Builds a horizontal menu as a tree of ASP.NET server controls: a table row of top-level items,
' where each item can have a hidden drop-down panel of group items. The appearance properties keep
' their settings in ViewState. The items come from a collection filled from the control's inner
' markup. At run time, OnInit clears the children, adds a stylesheet link and the embedded script,
' then builds the tree in two passes, one for the top row and one for the drop-down panels; Render
' then writes only those children. With no HTTP context, Render calls RenderDesignMode instead,
' which rebuilds a top-row-only tree and writes it itself, with generated ids and inline mouse
' handlers tying cells to panels on the client.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' ParseChildren(true, "Horizontal_MenuItems") makes ASP.NET read the elements inside the control's
''' tag as items of the Horizontal_MenuItems collection rather than as child controls. As a result,
''' the only child controls here are the ones OnInit and RenderDesignMode build. ToolboxData is the
''' tag a designer inserts, with {0} replaced by the tag prefix.
''' </summary>
<DefaultProperty("Text"), ToolboxData("<{0}:hmc runat=server></{0}:hmc>"), ParseChildren(true, "Horizontal_MenuItems")> _
Public Class hmc
    Inherits WebControl
    ''' <summary>
    ''' Horizontal placement of the menu. Both builders map it to a CSS text-align value; NotSet and
    ''' any unlisted value become "center", so only Left and Right move the menu away from the
    ''' centre.
    ''' </summary>
    Enum _MenuAlignment
        Left
        Center
        Right
        NotSet
    End Enum

    'Generic control properties are handled here
    <Category("Appearance"), Description("Adjust the layer level the menu sits on"), DefaultValueAttribute("999"),
     RefreshProperties(RefreshProperties.Repaint), Bindable(True), Localizable(True)> Property ZIndex() As String
        Get
            ' CStr of a missing ViewState entry gives Nothing, which becomes String.Empty below.
            ' DefaultValueAttribute("999") only informs the designer, so an unset ZIndex yields an
            ' empty z-index style, not 999.
            Dim s As String = CStr(ViewState("ZIndex"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ' Kept in ViewState. OnInit copies it into styles when it builds the tree, so a value
            ' assigned after Init does not reach the output.
            ViewState("ZIndex") = Value
        End Set
    End Property

    <Category("Appearance"), Description("Select the Path to your Menu Header Image File, that is displayed on top of the Menu Navigation Control. If left blank, no image will appear"),
     Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)),
     Browsable(True), Bindable(True), Localizable(True), DefaultValueAttribute(""),
     RefreshProperties(RefreshProperties.Repaint)> Property MenuHeaderImageURL() As String
        Get
            ' An unset header image returns the String.Empty instance itself, which is what both
            ' builders test for by reference to skip the header row.
            Dim s As String = CStr(ViewState("MenuHeaderImageURL"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ' Stored in ViewState and read once by whichever builder runs; the URL is passed to
            ' the header Image as given.
            ViewState("MenuHeaderImageURL") = Value
        End Set
    End Property

    <Category("Appearance"), Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left"),
     Bindable(True), RefreshProperties(RefreshProperties.Repaint), DefaultValueAttribute(""),
     Localizable(True)> Property MenuAlignment() As _MenuAlignment
        Get
            ' The boxed ViewState value is converted to the enum on return. When nothing has been
            ' stored the entry is Nothing, which converts to the enum's zero value, Left, even
            ' though the builders treat NotSet as centre.
            Return ViewState("MenuAlignment")
        End Get
        Set(ByVal Value As _MenuAlignment)
            ' The enum value is boxed into ViewState as it is; no range check is made, and an
            ' out-of-range value falls to the "center" case in the builders.
            ViewState("MenuAlignment") = Value
        End Set
    End Property

    <Category("Appearance"), Description("Select the path to a Seperate CSS StyleSheet file, that your MenuItems will inherit. This StyleSheet will be loaded at run time, and automatically added to your WebForm Header tag"),
     Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)),
     Browsable(True), Bindable(True), Localizable(True), DefaultValueAttribute(""),
     RefreshProperties(RefreshProperties.Repaint)> Property CssStyleSheet_Url() As String
        Get
            ' An unset stylesheet URL returns the String.Empty instance, which OnInit checks by
            ' reference before it adds a link element to the page header.
            Dim s As String = CStr(ViewState("CssStyleSheet_Url"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ' Only OnInit reads this, so at design time the stylesheet is never linked.
            ViewState("CssStyleSheet_Url") = Value
        End Set
    End Property

    <Category("Appearance"), Description("Select the path to a Background Image file, that your Menu Container will inherit."),
     Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)),
     Browsable(True), Bindable(True), Localizable(True), DefaultValueAttribute(""),
     RefreshProperties(RefreshProperties.Repaint)> Property BackgroundImage_Url() As String
        Get
            Dim s As String = CStr(ViewState("BackgroundImage_Url"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("BackgroundImage_Url") = Value
        End Set
    End Property

    ' Below, a object instance of hmc_MenuItem_CollectionEditor is instantiated, and this object contains the menu items
    ' and references to their sub-menu items.
    Dim hmc_MenuItems As New hmc_MenuItem_CollectionEditor
    ''' <summary>
    ''' Exposed read-only, so markup and code add items to the existing instance instead of
    ''' replacing it. PersistenceMode.InnerProperty and the visible serialization setting make the
    ''' designer write the items back as nested elements under the control's tag.
    ''' </summary>
    <Category("Menu Programming"), Description("Enter and program your menu items here, to be displayed by the menu control"),
     Bindable(True), PersistenceMode(PersistenceMode.InnerProperty),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     RefreshProperties(RefreshProperties.Repaint)> ReadOnly Property Horizontal_MenuItems() As hmc_MenuItem_CollectionEditor
        Get
            ' Returns the instance held in the field, so the builders' local variable and this
            ' property always refer to one collection. Because that field is not in ViewState, the
            ' items are rebuilt from markup or code on each request.
            Return hmc_MenuItems
        End Get
    End Property

    'Override the native Render event of the control
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' A control inside a running request has an HttpContext. Without one, as on a design
        ' surface, the design-mode path draws the menu instead.
        If (Context IsNot Nothing) Then
            ' WebControl's own Render would wrap the output in the control's begin and end tags.
            ' Calling RenderContents alone writes only the children OnInit built, so the container
            ' panel's div is the outermost markup.
            RenderContents(writer)
        Else
            ' RenderDesignMode does not use any tree from OnInit. It clears the children, builds a
            ' new top row and writes it to the writer itself.
            RenderDesignMode(writer)
        End If
    End Sub


    Public contentName As String

    'This sub is only called at run-time, and when real programming control is needed over the programming of the menu
    'using .NET. All items are accessed as objects, underlying native ASP.NET controls are loaded, and the menu is programmed at run-time
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        ' The base call comes first so the Init event is raised before the tree is rebuilt.
        MyBase.OnInit(e)
        ' Clearing first makes the tree built below the control's only content, even if children
        ' were added earlier.
        Me.Controls.Clear()
        ' A disabled control gets no stylesheet, no script and no children, so Render writes
        ' nothing for it.
        If Me.Enabled Then

            ' IsNot compares references here. When the property was never set, its getter returns
            ' String.Empty itself, so no link is added.
            If CssStyleSheet_Url IsNot String.Empty Then
                Dim cssControl As New System.Web.UI.HtmlControls.HtmlLink()
                cssControl.Attributes.Add("type", "text/css")
                cssControl.Attributes.Add("rel", "stylesheet")
                cssControl.Attributes.Add("href", CssStyleSheet_Url)
                ' This needs a server-side head element on the page (runat="server"), since
                ' Page.Header is Nothing without one.
                Page.Header.Controls.Add(cssControl)
            End If

            'Add a reference to the hmc.js file embedded in this assembly to the page
            Dim cs As System.Web.UI.ClientScriptManager = Page.ClientScript
            ' The include is keyed by this control's type and a fixed key, so several menus on one
            ' page register it only once.
            Dim cstype As Type = Me.GetType()
            If Not (cs.IsClientScriptIncludeRegistered(cstype, "menuHMC")) Then
                ' GetWebResourceUrl builds a URL serving the script embedded in this assembly
                ' under the given resource name. The inline handlers below call hmcShowGroupPanel,
                ' hmcHideGroupPanel, hmcChangeColors and hmcRestoreColors by name, so those
                ' functions must exist on the page.
                cs.RegisterClientScriptInclude("menuHMC", cs.GetWebResourceUrl(cstype, "MenuControl.hmc.js"))
            End If

            'Declare variables, assign constants
            Dim hmc_VMenuItem_Collection As hmc_MenuItem_CollectionEditor
            ' The With block changes nothing; the local simply ends up pointing at the same
            ' collection as the field.
            With hmc_MenuItems
                hmc_VMenuItem_Collection = Horizontal_MenuItems
            End With
            ' This count bounds both passes below. With zero items, only the placeholder cell is
            ' built.
            Dim MenuItem_Count As Integer = hmc_VMenuItem_Collection.GetCount
            Dim MenuItem_GroupItem_Count As Integer = 0
            Dim MenuItem_Total_Width As Integer = 0
            Dim MenuItem_Name As String = Nothing
            Dim MenuItem_Value As String = Nothing
            Dim MenuItem_IsHyperLink As Boolean = False
            Dim MenuItem_Url As String = Nothing
            Dim MenuItem_Target As String = Nothing
            Dim MenuItem_Css As String = Nothing
            Dim MenuItem_FontBold As Boolean = False
            Dim MenuItem_FontColor As String = Nothing
            Dim MenuItem_BackgroundColor As String = Nothing
            Dim MenuItem_OffSet_X As Integer = 0
            Dim MenuItem_OffSet_Y As Integer = 0
            Dim MenuItem_ShowUnderline As Boolean = False
            ' Assigning Nothing to an Integer gives 0; each item's own height replaces it in the
            ' loop.
            Dim MenuItem_ItemHeight As Integer = Nothing
            Dim MenuItem_ItemWidth As Integer = 0
            Dim MenuItem_Icon_Url As String = Nothing
            Dim MenuItem_Text_Alignment As String = Nothing
            Dim MenuItem_Image_Url As String = Nothing
            Dim MenuItem_RollOver_ImageUrl As String = Nothing
            Dim MenuItem_RollOver_FontColor As String = Nothing
            Dim MenuItem_RollOver_BackgroundColor As String = Nothing
            Dim Group_PanelCss As String = Nothing
            Dim Group_PanelHeight As Integer = 0
            Dim Group_PanelWidth As Integer = 0
            Dim Group_PanelOffSetX As Integer = 0
            Dim Group_PanelOffSetY As Integer = 0
            Dim Group_PanelBackgroundColor As String = Nothing
            Dim Group_PanelCellSpacing As Integer = 0
            Dim Group_PanelCellPadding As Integer = 0

            Dim Horizontal_MenuAlignment As String = Nothing
            ' Example: MenuAlignment = Right gives "right", which is applied as text-align on both
            ' the container panel and the table.
            Select Case MenuAlignment
                Case _MenuAlignment.Left : Horizontal_MenuAlignment = "left"
                Case _MenuAlignment.Center : Horizontal_MenuAlignment = "center"
                Case _MenuAlignment.Right : Horizontal_MenuAlignment = "right"
                Case _MenuAlignment.NotSet : Horizontal_MenuAlignment = "center"
                Case Else : Horizontal_MenuAlignment = "center"
            End Select

            'Begin render code
            Dim render_string As New LiteralControl
            ' The literal is the first child, so this HTML comment comes before the menu markup in
            ' the page.
            render_string.Text = "<!-- cyneVik.menu V1.4.0.0 for ASP.NET -->" & vbCrLf
            Me.Controls.Add(render_string)

            ' The container div is position:relative and carries the control's z-index. Margin
            ' "0px auto" centres the div when it has a width, while text-align places the table
            ' and items inside it.
            Dim VMenuContainer As New Panel
            With VMenuContainer
                ' Because ID is set, the div's rendered id follows ASP.NET's client-id rules. The
                ' cells and drop-down panels below instead write their id attribute directly, as
                ' the plain ID plus a suffix.
                .ID = ID & "_panelHMC"
                .Visible = Visible
                .Width = Width
                .Height = Height
                .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                ' Width and Height are Unit values; ToString gives text such as "300px", or an
                ' empty string when the unit is unset.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.Height, Height.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, Horizontal_MenuAlignment)
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            End With
            Me.Controls.Add(VMenuContainer)

            ' The table takes the control's border, colours, CSS class and tooltip. These
            ' WebControl settings show up on the table because Render writes no outer tag of the
            ' control's own.
            Dim VMenuTable As New Table
            With VMenuTable
                .CellPadding = 0
                .CellSpacing = 0
                ' This is only the starting width. Each top-level item below replaces it with the
                ' running sum of the item widths.
                .Width = Width
                .Height = Height
                .Style.Add(HtmlTextWriterStyle.TextAlign, Horizontal_MenuAlignment)
                .BorderWidth = BorderWidth
                .BorderColor = BorderColor
                .BorderStyle = BorderStyle
                .BackColor = BackColor
                .CssClass = CssClass
                .ToolTip = ToolTip

            End With
            VMenuContainer.Controls.Add(VMenuTable)

            ' Every top-level item becomes a cell in this one row, so the items sit side by side.
            Dim MenuImageRow As New TableRow
            VMenuTable.Controls.Add(MenuImageRow)

            ' This is the same reference test as for the stylesheet. A header row is added only
            ' for a set value, and because it is appended after the item row, the image appears
            ' beneath the items.
            If MenuHeaderImageURL Is String.Empty Then

            Else
                Dim MenuImageHeaderRow As New TableRow
                VMenuTable.Controls.Add(MenuImageHeaderRow)
                Dim MenuImage_Cell As New TableCell
                MenuImageHeaderRow.Controls.Add(MenuImage_Cell)
                Dim menuHeaderImage As New Image
                With menuHeaderImage
                    .ImageAlign = ImageAlign.Middle
                    .ImageUrl = MenuHeaderImageURL
                End With
                MenuImage_Cell.Controls.Add(menuHeaderImage)
            End If

            'Add literal control for empty menu panel
            If MenuItem_Count = 0 Then
                ' With no items, the row gets one placeholder cell with the text
                ' "Horizontal_MenuControl", so the table never has an empty row.
                Dim EmptyMenuCell As New TableCell
                EmptyMenuCell.Text = "Horizontal_MenuControl"
                MenuImageRow.Controls.Add(EmptyMenuCell)
            End If

            'Render the top level menu controls
            Dim MenuItem_Index As Integer = 0
            ' First pass: builds the visible top row. Each iteration reads one item's settings
            ' into the shared locals above, overwriting the previous item's values.
            For MenuItem_Index = 0 To MenuItem_Count - 1
                With hmc_VMenuItem_Collection
                    MenuItem_Name = .Item(MenuItem_Index).Name
                    MenuItem_Value = .Item(MenuItem_Index).Value
                    MenuItem_IsHyperLink = .Item(MenuItem_Index).MenuItem_IsHyperLink
                    MenuItem_Url = .Item(MenuItem_Index).MenuItem_Url
                    ' CStr turns the enum value into its numeric text, which is why the cases
                    ' below compare against "0" to "5".
                    MenuItem_Target = CStr(.Item(MenuItem_Index).MenuItem_URL_Target)
                    MenuItem_Css = .Item(MenuItem_Index).MenuItem_Css
                    MenuItem_FontBold = .Item(MenuItem_Index).MenuItem_FontBold
                    MenuItem_FontColor = .Item(MenuItem_Index).MenuItem_FontColor
                    MenuItem_BackgroundColor = .Item(MenuItem_Index).MenuItem_BackgroundColor
                    MenuItem_OffSet_X = .Item(MenuItem_Index).MenuItem_OffSet_X
                    MenuItem_OffSet_Y = .Item(MenuItem_Index).MenuItem_OffSet_Y
                    MenuItem_ShowUnderline = .Item(MenuItem_Index).MenuItem_ShowUnderline
                    MenuItem_ItemHeight = .Item(MenuItem_Index).MenuItem_ItemHeight
                    MenuItem_ItemWidth = .Item(MenuItem_Index).MenuItem_ItemWidth
                    MenuItem_Icon_Url = .Item(MenuItem_Index).MenuItem_Icon_Url
                    MenuItem_Text_Alignment = CStr(.Item(MenuItem_Index).MenuItem_Text_Alignment)
                    MenuItem_Image_Url = .Item(MenuItem_Index).MenuItem_Image_Url
                    MenuItem_RollOver_ImageUrl = .Item(MenuItem_Index).MenuItem_RollOver_ImageUrl
                    MenuItem_RollOver_FontColor = .Item(MenuItem_Index).MenuItem_RollOver_FontColor
                    MenuItem_RollOver_BackgroundColor = .Item(MenuItem_Index).MenuItem_RollOver_BackgroundColor

                End With

                'Convert VB Enums to text
                Dim MenuItem_Target_String As String = Nothing
                ' Example: a stored value of 1 becomes "_blank" and 5 becomes "_top". Values 0 and
                ' 4, and anything outside 0 to 5, all fall back to "_self".
                Select Case MenuItem_Target
                    Case "0" : MenuItem_Target_String = "_self"
                    Case "1" : MenuItem_Target_String = "_blank"
                    Case "2" : MenuItem_Target_String = "_parent"
                    Case "3" : MenuItem_Target_String = "_search"
                    Case "4" : MenuItem_Target_String = "_self"
                    Case "5" : MenuItem_Target_String = "_top"
                    Case Else : MenuItem_Target_String = "_self"
                End Select

                Dim MenuItem_Text_Alignment_String As String = Nothing
                ' Top-level items map 0 to "left", 1 to "center" and 2 to "right"; 3 and any other
                ' value give "left". Group items further down use "center" as their fallback
                ' instead.
                Select Case MenuItem_Text_Alignment
                    Case "0" : MenuItem_Text_Alignment_String = "left"
                    Case "1" : MenuItem_Text_Alignment_String = "center"
                    Case "2" : MenuItem_Text_Alignment_String = "right"
                    Case "3" : MenuItem_Text_Alignment_String = "left"
                    Case Else : MenuItem_Text_Alignment_String = "left"
                End Select

                'Create the top level menu items
                MenuItem_Total_Width = MenuItem_Total_Width + MenuItem_ItemWidth
                ' Unit converts implicitly from Integer as pixels. After items of width 100, 120
                ' and 80, the table width steps through 100px, 220px and 300px, ending at the sum.
                ' Once at least one item exists, this overrides the control's own Width set above.
                VMenuTable.Width = CType(MenuItem_Total_Width, WebControls.Unit)
                Dim MenuItem_Cell As New TableCell
                With MenuItem_Cell
                    ' The cell id is a raw attribute built from the control's plain ID, so with ID
                    ' "nav" the third item gets "nav_hmcI2". Its handlers and its drop-down panel
                    ' ("nav_hmcG2") are matched by these exact strings, so both passes must build
                    ' them the same way.
                    .Attributes.Add("id", ID & "_hmcI" & MenuItem_Index.ToString)
                    .VerticalAlign = VerticalAlign.Middle
                    ' Height and Width are set both as Unit properties and, just below, as
                    ' explicit pixel styles.
                    .Height = MenuItem_ItemHeight
                    .Width = MenuItem_ItemWidth
                    .CssClass = MenuItem_Css
                    .Style.Add(HtmlTextWriterStyle.Height, MenuItem_ItemHeight & "px")
                    .Style.Add(HtmlTextWriterStyle.Width, MenuItem_ItemWidth & "px")
                    .VerticalAlign = VerticalAlign.Middle
                    .Style.Add(HtmlTextWriterStyle.TextAlign, MenuItem_Text_Alignment_String)

                    ' VB's string = treats Nothing and "" as equal, so a missing or empty image
                    ' URL skips the background either way.
                    If MenuItem_Image_Url = Nothing Then
                    Else
                        ' The URL is resolved here because this value is written into a CSS
                        ' background image as it stands. "~/img/bar.png" becomes "/img/bar.png" at
                        ' the site root, or "/app/img/bar.png" in an application at "/app".
                        MenuItem_Image_Url = ResolveUrl(MenuItem_Image_Url)
                        ' The image becomes a centred, non-repeating background of the cell, so
                        ' the item's link, button or label sits on top of it.
                        .Style.Add(HtmlTextWriterStyle.BackgroundImage, MenuItem_Image_Url)
                        .Style.Add("background-repeat", "no-repeat")
                        .Style.Add("background-position", "center")
                    End If

                    'navigate to the top level menu items, and get their group item value
                    Dim MenuItem_Collection As Group_CollectionEditor
                    With hmc_VMenuItem_Collection
                        ' Each top-level item owns its group collection and panel settings. This
                        ' pass reads them to decide whether to attach drop-down handlers and to
                        ' pass the panel offsets to the link's handler.
                        MenuItem_Collection = .Item(MenuItem_Index).Horizontal_GroupItems
                    End With
                    MenuItem_GroupItem_Count = MenuItem_Collection.GetCount
                    Group_PanelCss = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelCss
                    Group_PanelHeight = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelHeight
                    Group_PanelWidth = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelWidth
                    Group_PanelOffSetX = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetX
                    Group_PanelOffSetY = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetY
                    Group_PanelBackgroundColor = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelBackgroundColor

                    'Only register the vertical control's onmouseover with the VMenu controls if there are
                    'vertical group items to show.
                    If MenuItem_GroupItem_Count > 0 Then
                        ' The cell's handlers name the cell and its panel by id; the panel itself
                        ' is built in the second pass with the same "_hmcG" id. Items without
                        ' group items get no cell handlers, so hovering them opens nothing.
                        .Attributes.Add("onmouseover", "hmcShowGroupPanel('" & ID & "_hmcI" & MenuItem_Index.ToString & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "')")
                        .Attributes.Add("onmouseout", "hmcHideGroupPanel('" & ID & "_hmcI" & MenuItem_Index.ToString & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "')")
                    End If

                End With
                ' Cells are appended in index order, so the on-screen order follows the collection
                ' order.
                MenuImageRow.Controls.Add(MenuItem_Cell)

                'Render the first menu item in the group collection with the top level control
                If MenuItem_IsHyperLink Then
                    ' A non-empty image URL was already resolved above, so an item with a
                    ' background image skips this branch and becomes an image button or a plain
                    ' link instead. A Nothing URL counts as empty here.
                    If MenuItem_Image_Url = String.Empty Then
                        Dim MenuItem_HyperLink As New Hyperlink
                        With MenuItem_HyperLink
                            ' The link gets a second id family, "_hmc1I" plus the index, which its
                            ' own colour handlers use.
                            .Attributes.Add("id", ID & "_hmc1I" & MenuItem_Index.ToString)
                            .Text = MenuItem_Value
                            .NavigateUrl = MenuItem_Url
                            .Target = MenuItem_Target_String
                            .Font.Bold = MenuItem_FontBold
                            .Font.Underline = MenuItem_ShowUnderline
                            .Height = MenuItem_ItemHeight
                            .Width = MenuItem_ItemWidth
                            .CssClass = MenuItem_Css
                            .Style.Add(HtmlTextWriterStyle.Color, MenuItem_FontColor)
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, MenuItem_BackgroundColor)
                            .Style.Add(HtmlTextWriterStyle.Visibility, "visible")

                            'Only register the vertical control's onmouseover with the VMenu controls if there are
                            'vertical group items to show.
                            If MenuItem_GroupItem_Count > 0 Then
                                ' Arguments in order: link id, panel id, rollover font colour,
                                ' rollover background colour, item width as a quoted string, then
                                ' the panel's X and Y offsets as bare numbers. Example for item 0
                                ' of "nav" with width 120 and offsets 0 and 25:
                                ' hmcShowGroupPanel('nav_hmc1I0', 'nav_hmcG0', ..., '120', 0, 25).
                                ' hmcChangeColors then applies the rollover colours to the link.
                                .Attributes.Add("onmouseover", "hmcShowGroupPanel('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                            & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "', '" & MenuItem_RollOver_FontColor _
                                            & "', '" & MenuItem_RollOver_BackgroundColor & "', '" & MenuItem_ItemWidth & "', " & Group_PanelOffSetX _
                                            & ", " & Group_PanelOffSetY & "); hmcChangeColors('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                            & "', '" & MenuItem_RollOver_FontColor & "', '" & MenuItem_RollOver_BackgroundColor & "');")
                                ' Leaving the link hides the panel and passes the normal font and
                                ' background colours, the same pair given to hmcRestoreColors.
                                .Attributes.Add("onmouseout", "hmcHideGroupPanel('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                            & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "', '" & MenuItem_FontColor _
                                            & "', '" & MenuItem_BackgroundColor & "'); hmcRestoreColors('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                            & "', '" & MenuItem_FontColor & "', '" & MenuItem_BackgroundColor & "');")
                            Else
                                ' Without group items, the link only swaps colours on hover and
                                ' restores them on leave.
                                .Attributes.Add("onmouseover", "hmcChangeColors('" & ID & "_hmc1I" & MenuItem_Index.ToString &
                                            "', '" & MenuItem_RollOver_FontColor & "', '" & MenuItem_RollOver_BackgroundColor & "')")
                                .Attributes.Add("onmouseout", "hmcRestoreColors('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                            & "', '" & MenuItem_FontColor & "', '" & MenuItem_BackgroundColor & "')")
                            End If
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_HyperLink)

                        ' The icon is optional, and its URL is used as given, with no ResolveUrl,
                        ' unlike the background image.
                        If MenuItem_Icon_Url = Nothing Then
                        Else
                            Dim menuImage As New Image
                            With menuImage
                                .ImageUrl = MenuItem_Icon_Url
                                .ImageAlign = ImageAlign.Middle
                                ' The icon and the label below share the item's X and Y offsets as
                                ' relative positions, so they shift together.
                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            End With
                            MenuItem_HyperLink.Controls.Add(menuImage)
                        End If

                        ' Once the link has child controls, HyperLink renders them in place of its
                        ' Text. This label therefore carries the item's text, with the offsets and
                        ' bold setting applied.
                        Dim hyper_Label As New Label
                        With hyper_Label
                            .Style.Add(HtmlTextWriterStyle.Position, "relative")
                            .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                            .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                            .Text = MenuItem_Value
                            .Font.Bold = MenuItem_FontBold
                        End With
                        MenuItem_HyperLink.Controls.Add(hyper_Label)

                    ElseIf MenuItem_Value = Nothing Then
                        'Create the imagebutton
                        Dim MenuItem_ImageButton As New ImageButton
                        ' Reached for a link item with a background image and a Nothing or empty
                        ' Value, so AlternateText ends up empty too.
                        With MenuItem_ImageButton
                            .AlternateText = MenuItem_Value
                            .ImageAlign = ImageAlign.Middle
                            .ImageUrl = MenuItem_Image_Url
                            ' PostBackUrl makes the button post the form to the item's URL. The
                            ' item's target setting is not applied on this path.
                            .PostBackUrl = MenuItem_Url
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_ImageButton)
                    Else
                        ' Reached for a link item that has both a background image and a Value. It
                        ' becomes a plain link with no target, inline colours or hover handlers.
                        Dim MenuItem_HyperLink As New Hyperlink
                        With MenuItem_HyperLink
                            ' The ID comes from the item's Name, so these names must be unique
                            ' within the enclosing naming container, as for any server control ID.
                            .ID = MenuItem_Name
                            .Text = MenuItem_Value
                            .NavigateUrl = MenuItem_Url
                            .Font.Bold = MenuItem_FontBold
                            .Font.Underline = MenuItem_ShowUnderline
                            .Height = MenuItem_ItemHeight
                            .Width = MenuItem_ItemWidth
                            .CssClass = MenuItem_Css
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_HyperLink)
                    End If
                Else
                    ' Items that are not links become a label with the offsets, font colour and
                    ' CSS class. The label gets no hover handlers, though its cell may have them.
                    Dim MenuItem_Label As New Label
                    With MenuItem_Label
                        .ID = MenuItem_Name
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                        .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                        .Text = MenuItem_Value
                        .Font.Bold = MenuItem_FontBold
                        .CssClass = MenuItem_Css
                        .Style.Add(HtmlTextWriterStyle.Color, MenuItem_FontColor)
                    End With
                    MenuItem_Cell.Controls.Add(MenuItem_Label)
                End If
            Next

            'Execute the following code, only if there is a top level group item
            Dim GroupItem_Name As String = Nothing
            Dim GroupItem_Value As String = Nothing
            Dim GroupItem_IsHyperLink As Boolean = False
            Dim GroupItem_Url As String = Nothing
            Dim GroupItem_Target As String = Nothing
            Dim GroupItem_Css As String = Nothing
            Dim GroupItem_FontBold As Boolean = False
            Dim GroupItem_FontColor As String = Nothing
            Dim GroupItem_BackgroundColor As String = Nothing
            Dim GroupItem_OffSet_X As Integer = 0
            Dim GroupItem_OffSet_Y As Integer = 0
            Dim GroupItem_ShowUnderline As Boolean = False
            Dim GroupItem_ItemHeight As Integer = 0
            Dim GroupItem_ItemWidth As Integer = 0
            Dim GroupItem_Icon_Url As String = Nothing
            Dim GroupItem_Text_Alignment As String = Nothing
            Dim GroupItem_Image_Url As String = Nothing
            Dim GroupItem_RollOver_ImageUrl As String = Nothing
            Dim GroupItem_RollOver_FontColor As String = Nothing
            Dim GroupItem_RollOver_BackgroundColor As String = Nothing
            Dim GroupItem_Index As Integer = 0

            ' Second pass: builds a drop-down panel for every top-level item that has group items.
            ' The panels are appended to this control after the container panel, so in the output
            ' they follow the whole menu table rather than sitting inside its cells.
            For MenuItem_Index = 0 To MenuItem_Count - 1
                Dim MenuItem_Collection As Group_CollectionEditor
                With hmc_VMenuItem_Collection
                    MenuItem_Collection = .Item(MenuItem_Index).Horizontal_GroupItems
                End With
                MenuItem_GroupItem_Count = MenuItem_Collection.GetCount
                Group_PanelCss = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelCss
                Group_PanelHeight = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelHeight
                Group_PanelWidth = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelWidth
                Group_PanelOffSetX = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetX
                Group_PanelOffSetY = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetY
                Group_PanelBackgroundColor = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelBackgroundColor
                ' Cell spacing and padding are read only in this pass, because only the drop-down
                ' table uses them.
                Group_PanelCellSpacing = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelCellSpacing
                Group_PanelCellPadding = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelCellPadding

                ' Items without group items get no panel, matching the first pass, which gave
                ' their cells no handlers.
                If MenuItem_GroupItem_Count > 0 Then
                    Dim group_item_container As New Panel
                    With group_item_container
                        .CssClass = Group_PanelCss
                        .Height = Group_PanelHeight
                        .Width = Group_PanelWidth
                        ' The panel id uses the same "_hmcG" plus index form that the top-row
                        ' handlers pass, for example "nav_hmcG2". If either side changes, the
                        ' client functions will not find the panel.
                        .Attributes.Add("id", ID & "_hmcG" & MenuItem_Index.ToString)
                        .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                        ' Absolute positioning and display:none keep the panel out of the page
                        ' flow and hidden until the client script shows it; it shares the menu's
                        ' z-index.
                        .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                        .Style.Add(HtmlTextWriterStyle.Display, "none")

                        'Register the vertical control's onmouseover with the VMenu controls
                        .Attributes.Add("onmouseover", "hmcShowGroupPanel('" & ID & "_hmcI" & MenuItem_Index.ToString & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "')")
                        .Attributes.Add("onmouseout", "hmcHideGroupPanel('" & ID & "_hmcI" & MenuItem_Index.ToString & "', '" & ID & "_hmcG" & MenuItem_Index.ToString & "')")
                    End With
                    ' The panel's own handlers reuse the cell id and panel id, so moving the
                    ' pointer from the item onto the open panel calls the same show function
                    ' again.
                    Me.Controls.Add(group_item_container)

                    'Render the group items as children of the top level hmc_MenuItems
                    Dim VMenuTable_gi As New Table
                    With VMenuTable_gi
                        .Width = Group_PanelWidth
                        .Height = Group_PanelHeight
                        ' Border colour, style and width are fixed here, unlike the top-level
                        ' table, which copies the control's border settings.
                        .BorderColor = Drawing.Color.Gray
                        .BorderStyle = BorderStyle.Solid
                        .BorderWidth = 1
                        .CellPadding = Group_PanelCellPadding
                        .CellSpacing = Group_PanelCellSpacing
                        ' Under VB's string rules, Nothing and "" both equal "", so the background
                        ' style is added only for a real colour.
                        If Group_PanelBackgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, Group_PanelBackgroundColor)

                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, "0px")
                        .Style.Add(HtmlTextWriterStyle.Top, "0px")

                    End With
                    group_item_container.Controls.Add(VMenuTable_gi)

                    'Create the vertical menu items as a child of the Horizontal_MenuItems
                    For GroupItem_Index = 0 To MenuItem_GroupItem_Count - 1
                        ' Each group item's settings are read into the shared GroupItem locals,
                        ' overwriting the previous item's values.
                        With MenuItem_Collection
                            GroupItem_Name = .Item(GroupItem_Index).Name
                            GroupItem_Value = .Item(GroupItem_Index).Value
                            GroupItem_IsHyperLink = .Item(GroupItem_Index).Group_IsHyperLink
                            GroupItem_Url = .Item(GroupItem_Index).Group_Url
                            GroupItem_Target = CStr(.Item(GroupItem_Index).Group_URL_Target)
                            GroupItem_Css = .Item(GroupItem_Index).Group_Css
                            GroupItem_FontBold = .Item(GroupItem_Index).Group_FontBold
                            GroupItem_FontColor = .Item(GroupItem_Index).Group_FontColor
                            GroupItem_BackgroundColor = .Item(GroupItem_Index).Group_BackgroundColor
                            GroupItem_OffSet_X = .Item(GroupItem_Index).Group_OffSet_X
                            GroupItem_OffSet_Y = .Item(GroupItem_Index).Group_OffSet_Y
                            GroupItem_ShowUnderline = .Item(GroupItem_Index).Group_ShowUnderline
                            GroupItem_ItemHeight = .Item(GroupItem_Index).Group_ItemHeight
                            GroupItem_ItemWidth = .Item(GroupItem_Index).Group_ItemWidth
                            GroupItem_Icon_Url = .Item(GroupItem_Index).Group_Icon_Url
                            GroupItem_Text_Alignment = CStr(.Item(GroupItem_Index).Group_Text_Alignment)
                            GroupItem_Image_Url = .Item(GroupItem_Index).Group_Image_Url
                            GroupItem_RollOver_ImageUrl = .Item(GroupItem_Index).Group_RollOver_ImageUrl
                            GroupItem_RollOver_BackgroundColor = .Item(GroupItem_Index).Group_RollOver_BackgroundColor
                            GroupItem_RollOver_FontColor = .Item(GroupItem_Index).Group_RollOver_FontColor
                        End With

                        'Convert VB Enums
                        Dim GroupItem_Text_Alignment_String As String = Nothing
                        ' Group items map 0 to "left", 1 to "center" and 2 to "right"; 3 and any
                        ' other value give "center", not "left" as for top-level items.
                        Select Case GroupItem_Text_Alignment
                            Case "0" : GroupItem_Text_Alignment_String = "left"
                            Case "1" : GroupItem_Text_Alignment_String = "center"
                            Case "2" : GroupItem_Text_Alignment_String = "right"
                            Case "3" : GroupItem_Text_Alignment_String = "center"
                            Case Else : GroupItem_Text_Alignment_String = "center"
                        End Select

                        Dim GroupItem_Target_String As String = Nothing
                        ' This is the same target mapping as the top row: 1 gives "_blank", 5
                        ' gives "_top", and 0, 4 or anything else give "_self".
                        Select Case GroupItem_Target
                            Case "0" : GroupItem_Target_String = "_self"
                            Case "1" : GroupItem_Target_String = "_blank"
                            Case "2" : GroupItem_Target_String = "_parent"
                            Case "3" : GroupItem_Target_String = "_search"
                            Case "4" : GroupItem_Target_String = "_self"
                            Case "5" : GroupItem_Target_String = "_top"
                            Case Else : GroupItem_Target_String = "_self"
                        End Select

                        ' Each group item gets its own row, which stacks the drop-down entries
                        ' vertically.
                        Dim VMenu_Cell_gi As New TableRow
                        VMenuTable_gi.Controls.Add(VMenu_Cell_gi)

                        ' TableCell renders its Text only while it has no child controls. Both
                        ' branches below add a child, which is then written in its place.
                        Dim VMenu_Cell_gi_Text As New TableCell
                        With VMenu_Cell_gi_Text
                            .Text = GroupItem_Value
                            .CssClass = GroupItem_Css
                            .Height = GroupItem_ItemHeight
                            .Width = GroupItem_ItemWidth
                            .Style.Add(HtmlTextWriterStyle.Width, GroupItem_ItemWidth.ToString & "px")
                            .Style.Add(HtmlTextWriterStyle.Height, GroupItem_ItemHeight.ToString & "px")
                            .Style.Add("nowrap", "nowrap")
                            .VerticalAlign = VerticalAlign.Middle
                            ' The cells get a fixed z-index of 1000, regardless of the control's
                            ' ZIndex property.
                            .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, GroupItem_Text_Alignment_String)
                        End With
                        VMenu_Cell_gi.Controls.Add(VMenu_Cell_gi_Text)

                        'Render the second level menu items
                        If GroupItem_IsHyperLink Then
                            Dim GroupItem_Hyperlink As New HyperLink
                            With GroupItem_Hyperlink
                                ' Group link ids combine the panel id, "MI" and the group index.
                                ' For example, "nav_hmcG2MI0" is the first entry under the third
                                ' item. The colour handlers below address the link by this id.
                                .Attributes.Add("id", ID & "_hmcG" & MenuItem_Index.ToString & "MI" & GroupItem_Index.ToString)
                                .CssClass = GroupItem_Css
                                .NavigateUrl = GroupItem_Url
                                .Target = GroupItem_Target_String
                                .Font.Underline = GroupItem_ShowUnderline
                                .Height = GroupItem_ItemHeight
                                .Width = GroupItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Color, GroupItem_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, GroupItem_BackgroundColor)
                                ' Hover applies the group item's rollover colours, and leaving
                                ' restores its normal font and background colours. No panel
                                ' functions are called here, since the panel's own handlers manage
                                ' its visibility.
                                .Attributes.Add("onmouseover", "hmcChangeColors('" & ID & "_hmcG" & MenuItem_Index.ToString _
                                                & "MI" & GroupItem_Index.ToString & "', '" & GroupItem_RollOver_FontColor _
                                                & "', '" & GroupItem_RollOver_BackgroundColor & "')")
                                .Attributes.Add("onmouseout", "hmcRestoreColors('" & ID & "_hmcG" & MenuItem_Index.ToString _
                                                & "MI" & GroupItem_Index.ToString & "', '" & GroupItem_FontColor _
                                                & "', '" & GroupItem_BackgroundColor & "')")
                            End With
                            VMenu_Cell_gi_Text.Controls.Add(GroupItem_Hyperlink)

                            'Add optional icon section
                            Dim VMenu_Cell_gi_Icon As New TableCell
                            ' Linked group items get a second, 16px cell for an icon. It is added
                            ' even when there is no icon, so linked rows are one cell wider than
                            ' label-only rows.
                            With VMenu_Cell_gi_Icon
                                .Width = 16
                                .Height = GroupItem_ItemHeight
                                .Style.Add(HtmlTextWriterStyle.Width, "16px")
                                .Style.Add(HtmlTextWriterStyle.Height, GroupItem_ItemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                                .VerticalAlign = VerticalAlign.Middle
                                .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            End With
                            VMenu_Cell_gi.Controls.Add(VMenu_Cell_gi_Icon)

                            ' The icon URL is used as given; only the group image below goes
                            ' through ResolveUrl.
                            If GroupItem_Icon_Url = Nothing Then
                            Else
                                Dim gi_Icon As New Image
                                With gi_Icon
                                    .ImageUrl = GroupItem_Icon_Url
                                    .ImageAlign = ImageAlign.Middle
                                End With
                                VMenu_Cell_gi_Icon.Controls.Add(gi_Icon)
                            End If

                            ' Any value other than Nothing takes this path, including an empty
                            ' string. The link then shows only the image, since its Text was never
                            ' set.
                            If GroupItem_Image_Url IsNot Nothing Then
                                ' The URL is resolved as for top-level images, so "~/img/a.png"
                                ' becomes "/img/a.png" at the site root.
                                GroupItem_Image_Url = ResolveUrl(GroupItem_Image_Url)
                                Dim GroupItem_Image As New Image
                                GroupItem_Image.ImageUrl = GroupItem_Image_Url
                                GroupItem_Hyperlink.Controls.Add(GroupItem_Image)
                            Else
                                ' Without an image, the link's content is a label holding the
                                ' text, shifted by the group item's X and Y offsets.
                                Dim gi_Label As New Label
                                With gi_Label
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, GroupItem_OffSet_X.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, GroupItem_OffSet_Y.ToString & "px")
                                    .Text = GroupItem_Value
                                    .Font.Bold = GroupItem_FontBold
                                End With
                                GroupItem_Hyperlink.Controls.Add(gi_Label)
                            End If
                        Else
                            ' Group items that are not links become a label in the text cell with
                            ' inline colours and offsets. Their row has no icon cell and no hover
                            ' handlers.
                            Dim GroupItem_Label As New Label
                            With GroupItem_Label
                                ' As with top-level labels, the Name becomes a server ID, so it
                                ' must be unique in the same way.
                                .ID = GroupItem_Name
                                .Text = GroupItem_Value
                                .Font.Bold = GroupItem_FontBold
                                .CssClass = GroupItem_Css
                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, GroupItem_OffSet_X.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Top, GroupItem_OffSet_Y.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Color, GroupItem_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, GroupItem_BackgroundColor)
                            End With
                            VMenu_Cell_gi_Text.Controls.Add(GroupItem_Label)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    'Similar to OnInit, but to display during DesignTime
    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)
        'Renders the Control, during design-time
        Me.Controls.Clear()
        ' At design time, a disabled control adds nothing and writes nothing.
        If Me.Enabled Then

            ' Builds the same top row as OnInit from the same collection, but with no stylesheet
            ' link, no script include and no drop-down panels.
            Dim hmc_VMenuItem_Collection As hmc_MenuItem_CollectionEditor
            With hmc_MenuItems
                hmc_VMenuItem_Collection = Horizontal_MenuItems
            End With
            Dim MenuItem_Count As Integer = hmc_VMenuItem_Collection.GetCount
            Dim MenuItem_GroupItem_Count As Integer = 0
            Dim MenuItem_Total_Width As Integer = 0
            Dim MenuItem_Name As String = Nothing
            Dim MenuItem_Value As String = Nothing
            Dim MenuItem_IsHyperLink As Boolean = False
            Dim MenuItem_Url As String = Nothing
            Dim MenuItem_Target As String = Nothing
            Dim MenuItem_Css As String = Nothing
            Dim MenuItem_FontBold As Boolean = False
            Dim MenuItem_FontColor As String = Nothing
            Dim MenuItem_BackgroundColor As String = Nothing
            Dim MenuItem_OffSet_X As Integer = 0
            Dim MenuItem_OffSet_Y As Integer = 0
            Dim MenuItem_ShowUnderline As Boolean = False
            Dim MenuItem_ItemHeight As Integer = Nothing
            Dim MenuItem_ItemWidth As Integer = 0
            Dim MenuItem_Icon_Url As String = Nothing
            Dim MenuItem_Text_Alignment As String = Nothing
            Dim MenuItem_Image_Url As String = Nothing
            Dim MenuItem_RollOver_ImageUrl As String = Nothing
            Dim MenuItem_RollOver_FontColor As String = Nothing
            Dim MenuItem_RollOver_BackgroundColor As String = Nothing
            Dim Group_PanelHeight As Integer = 0
            Dim Group_PanelWidth As Integer = 0
            Dim Group_PanelOffSetX As Integer = 0
            Dim Group_PanelOffSetY As Integer = 0
            Dim Group_PanelBackgroundColor As String = Nothing
            Dim Group_PanelCellSpacing As Integer = 0
            Dim Group_PanelCellPadding As Integer = 0

            Dim Horizontal_MenuAlignment As String = Nothing
            Select Case MenuAlignment
                Case _MenuAlignment.Left : Horizontal_MenuAlignment = "left"
                Case _MenuAlignment.Center : Horizontal_MenuAlignment = "center"
                Case _MenuAlignment.Right : Horizontal_MenuAlignment = "right"
                Case _MenuAlignment.NotSet : Horizontal_MenuAlignment = "center"
                Case Else : Horizontal_MenuAlignment = "center"
            End Select

            'Begin write code
            Dim renderVersion As New System.Version()
            Dim render_string As New LiteralControl
            render_string.Text = "<!-- cyneVik.HMC V" & renderVersion.ToString & " for ASP.NET -->" & vbCrLf
            Me.Controls.Add(render_string)

            ' The container and table are set up exactly as in OnInit, so design-time sizing,
            ' border and alignment match run time.
            Dim VMenuContainer As New Panel
            With VMenuContainer
                .ID = ID & "_panelHMC"
                .Visible = Visible
                .Width = Width
                .Height = Height
                .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .Style.Add(HtmlTextWriterStyle.Height, Height.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, Horizontal_MenuAlignment)
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            End With
            Me.Controls.Add(VMenuContainer)

            Dim VMenuTable As New Table
            With VMenuTable
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Width
                .Height = Height
                .Style.Add(HtmlTextWriterStyle.TextAlign, Horizontal_MenuAlignment)
                .BorderWidth = BorderWidth
                .BorderColor = BorderColor
                .BorderStyle = BorderStyle
                .BackColor = BackColor
                .CssClass = CssClass
                .ToolTip = ToolTip

            End With
            VMenuContainer.Controls.Add(VMenuTable)

            Dim MenuImageRow As New TableRow
            VMenuTable.Controls.Add(MenuImageRow)

            ' As at run time, the header row is added only when the URL is set, and it then sits
            ' below the item row.
            If MenuHeaderImageURL Is String.Empty Then

            Else
                Dim MenuImageHeaderRow As New TableRow
                VMenuTable.Controls.Add(MenuImageHeaderRow)
                Dim MenuImage_Cell As New TableCell
                MenuImageHeaderRow.Controls.Add(MenuImage_Cell)
                Dim menuHeaderImage As New Image
                With menuHeaderImage
                    .ImageAlign = ImageAlign.Middle
                    .ImageUrl = MenuHeaderImageURL
                End With
                MenuImage_Cell.Controls.Add(menuHeaderImage)
            End If

            'Add literal control for empty menu panel
            If MenuItem_Count = 0 Then
                Dim EmptyMenuCell As New TableCell
                EmptyMenuCell.Text = "Horizontal_MenuControl"
                MenuImageRow.Controls.Add(EmptyMenuCell)
            End If

            'Render the top level menu controls
            Dim MenuItem_Index As Integer = 0
            ' Per-item reading and the enum mappings are the same as in OnInit, so the alignment
            ' and target examples there apply here too.
            For MenuItem_Index = 0 To MenuItem_Count - 1
                With hmc_VMenuItem_Collection
                    MenuItem_Name = .Item(MenuItem_Index).Name
                    MenuItem_Value = .Item(MenuItem_Index).Value
                    MenuItem_IsHyperLink = .Item(MenuItem_Index).MenuItem_IsHyperLink
                    MenuItem_Url = .Item(MenuItem_Index).MenuItem_Url
                    MenuItem_Target = CStr(.Item(MenuItem_Index).MenuItem_URL_Target)
                    MenuItem_Css = .Item(MenuItem_Index).MenuItem_Css
                    MenuItem_FontBold = .Item(MenuItem_Index).MenuItem_FontBold
                    MenuItem_FontColor = .Item(MenuItem_Index).MenuItem_FontColor
                    MenuItem_BackgroundColor = .Item(MenuItem_Index).MenuItem_BackgroundColor
                    MenuItem_OffSet_X = .Item(MenuItem_Index).MenuItem_OffSet_X
                    MenuItem_OffSet_Y = .Item(MenuItem_Index).MenuItem_OffSet_Y
                    MenuItem_ShowUnderline = .Item(MenuItem_Index).MenuItem_ShowUnderline
                    MenuItem_ItemHeight = .Item(MenuItem_Index).MenuItem_ItemHeight
                    MenuItem_ItemWidth = .Item(MenuItem_Index).MenuItem_ItemWidth
                    MenuItem_Icon_Url = .Item(MenuItem_Index).MenuItem_Icon_Url
                    MenuItem_Text_Alignment = CStr(.Item(MenuItem_Index).MenuItem_Text_Alignment)
                    MenuItem_Image_Url = .Item(MenuItem_Index).MenuItem_Image_Url
                    MenuItem_RollOver_ImageUrl = .Item(MenuItem_Index).MenuItem_RollOver_ImageUrl
                    MenuItem_RollOver_FontColor = .Item(MenuItem_Index).MenuItem_RollOver_FontColor
                    MenuItem_RollOver_BackgroundColor = .Item(MenuItem_Index).MenuItem_RollOver_BackgroundColor
                End With

                'Convert VB Enums to text
                Dim MenuItem_Target_String As String = Nothing
                Select Case MenuItem_Target
                    Case "0" : MenuItem_Target_String = "_self"
                    Case "1" : MenuItem_Target_String = "_blank"
                    Case "2" : MenuItem_Target_String = "_parent"
                    Case "3" : MenuItem_Target_String = "_search"
                    Case "4" : MenuItem_Target_String = "_self"
                    Case "5" : MenuItem_Target_String = "_top"
                    Case Else : MenuItem_Target_String = "_self"
                End Select

                Dim MenuItem_Text_Alignment_String As String = Nothing
                Select Case MenuItem_Text_Alignment
                    Case "0" : MenuItem_Text_Alignment_String = "left"
                    Case "1" : MenuItem_Text_Alignment_String = "center"
                    Case "2" : MenuItem_Text_Alignment_String = "right"
                    Case "3" : MenuItem_Text_Alignment_String = "left"
                    Case Else : MenuItem_Text_Alignment_String = "left"
                End Select

                'Create the top level menu items
                MenuItem_Total_Width = MenuItem_Total_Width + MenuItem_ItemWidth
                ' Same running-width rule as at run time: the table ends up as wide as the sum of
                ' the item widths.
                VMenuTable.Width = CType(MenuItem_Total_Width, WebControls.Unit)
                Dim MenuItem_Cell As New TableCell
                With MenuItem_Cell
                    .Attributes.Add("id", ID & "_hmcI" & MenuItem_Index.ToString)
                    .VerticalAlign = VerticalAlign.Middle
                    .Height = MenuItem_ItemHeight
                    .Width = MenuItem_ItemWidth
                    .CssClass = MenuItem_Css
                    .Style.Add(HtmlTextWriterStyle.Height, MenuItem_ItemHeight & "px")
                    .Style.Add(HtmlTextWriterStyle.Width, MenuItem_ItemWidth & "px")
                    .VerticalAlign = VerticalAlign.Middle
                    .Style.Add(HtmlTextWriterStyle.TextAlign, MenuItem_Text_Alignment_String)

                    If MenuItem_Image_Url = Nothing Then
                    Else
                        ' ResolveUrl is not used at design time; the "~" is simply removed, so
                        ' "~/img/bar.png" becomes "/img/bar.png" whatever the application path.
                        MenuItem_Image_Url = MenuItem_Image_Url.Replace("~", "")
                        .Style.Add(HtmlTextWriterStyle.BackgroundImage, MenuItem_Image_Url)
                        .Style.Add("background-repeat", "no-repeat")
                        .Style.Add("background-position", "center")
                    End If

                    'navigate to the top level menu items, and get their group item value
                    Dim MenuItem_Collection As Group_CollectionEditor
                    With hmc_VMenuItem_Collection
                        MenuItem_Collection = .Item(MenuItem_Index).Horizontal_GroupItems
                    End With
                    MenuItem_GroupItem_Count = MenuItem_Collection.GetCount
                    Group_PanelHeight = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelHeight
                    Group_PanelWidth = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelWidth
                    Group_PanelOffSetX = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetX
                    Group_PanelOffSetY = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelOffSetY
                    Group_PanelBackgroundColor = hmc_VMenuItem_Collection.Item(MenuItem_Index).Group_PanelBackgroundColor

                    'Only register the vertical control's onmouseover with the VMenu controls if there are
                    'vertical group items to show.
                    If MenuItem_GroupItem_Count > 0 Then
                        ' At design time, the full show-and-recolour handler goes on the cell
                        ' itself, and its ids use the "_hmc1I" and "_hmc1G" forms.
                        .Attributes.Add("onmouseover", "hmcShowGroupPanel('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                    & "', '" & ID & "_hmc1G" & MenuItem_Index.ToString & "', '" & MenuItem_RollOver_FontColor _
                                    & "', '" & MenuItem_RollOver_BackgroundColor & "', '" & MenuItem_ItemWidth & "', " & Group_PanelOffSetX _
                                    & ", " & Group_PanelOffSetY & "); hmcChangeColors('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                    & "', '" & MenuItem_RollOver_FontColor & "', '" & MenuItem_RollOver_BackgroundColor & "');")
                        .Attributes.Add("onmouseout", "hmcHideGroupPanel('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                    & "', '" & ID & "_hmc1G" & MenuItem_Index.ToString & "', '" & MenuItem_FontColor _
                                    & "', '" & MenuItem_BackgroundColor & "'); hmcRestoreColors('" & ID & "_hmc1I" & MenuItem_Index.ToString _
                                    & "', '" & MenuItem_FontColor & "', '" & MenuItem_BackgroundColor & "');")
                    End If

                End With
                MenuImageRow.Controls.Add(MenuItem_Cell)

                'Render the first menu item in the group collection with the top level control
                If MenuItem_IsHyperLink Then
                    ' The link is built as at run time but without hover handlers, since in this
                    ' method they sit on the cell.
                    If MenuItem_Image_Url = String.Empty Then
                        Dim MenuItem_HyperLink As New Hyperlink
                        With MenuItem_HyperLink
                            .Attributes.Add("id", ID & "_hmc1I" & MenuItem_Index.ToString)
                            .Text = MenuItem_Value
                            .NavigateUrl = MenuItem_Url
                            .Target = MenuItem_Target_String
                            .Font.Bold = MenuItem_FontBold
                            .Font.Underline = MenuItem_ShowUnderline
                            .Height = MenuItem_ItemHeight
                            .Width = MenuItem_ItemWidth
                            .CssClass = MenuItem_Css
                            .Style.Add(HtmlTextWriterStyle.Color, MenuItem_FontColor)
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, MenuItem_BackgroundColor)
                            .Style.Add(HtmlTextWriterStyle.Visibility, "visible")
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_HyperLink)

                        If MenuItem_Icon_Url = Nothing Then
                        Else
                            Dim menuImage As New Image
                            With menuImage
                                .ImageUrl = MenuItem_Icon_Url
                                .ImageAlign = ImageAlign.Middle
                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            End With
                            MenuItem_HyperLink.Controls.Add(menuImage)
                        End If

                        Dim hyper_Label As New Label
                        With hyper_Label
                            .Style.Add(HtmlTextWriterStyle.Position, "relative")
                            .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                            .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                            .Text = MenuItem_Value
                            .Font.Bold = MenuItem_FontBold
                        End With
                        MenuItem_HyperLink.Controls.Add(hyper_Label)

                    ElseIf MenuItem_Value = Nothing Then
                        'Create the imagebutton
                        Dim MenuItem_ImageButton As New ImageButton
                        ' The image button and plain link branches are built the same way as in
                        ' OnInit.
                        With MenuItem_ImageButton
                            .AlternateText = MenuItem_Value
                            .ImageAlign = ImageAlign.Middle
                            .ImageUrl = MenuItem_Image_Url
                            .PostBackUrl = MenuItem_Url
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_ImageButton)
                    Else
                        Dim MenuItem_HyperLink As New Hyperlink
                        With MenuItem_HyperLink
                            .ID = MenuItem_Name
                            .Text = MenuItem_Value
                            .NavigateUrl = MenuItem_Url
                            .Font.Bold = MenuItem_FontBold
                            .Font.Underline = MenuItem_ShowUnderline
                            .Height = MenuItem_ItemHeight
                            .Width = MenuItem_ItemWidth
                            .CssClass = MenuItem_Css
                        End With
                        MenuItem_Cell.Controls.Add(MenuItem_HyperLink)
                    End If
                Else
                    Dim MenuItem_Label As New Label
                    With MenuItem_Label
                        .ID = MenuItem_Name
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, MenuItem_OffSet_X.ToString & "px")
                        .Style.Add(HtmlTextWriterStyle.Top, MenuItem_OffSet_Y.ToString & "px")
                        .Text = MenuItem_Value
                        .Font.Bold = MenuItem_FontBold
                        .CssClass = MenuItem_Css
                        .Style.Add(HtmlTextWriterStyle.Color, MenuItem_FontColor)
                    End With
                    MenuItem_Cell.Controls.Add(MenuItem_Label)
                End If
            Next

            ' Only the container panel and its descendants go to the writer. Since no drop-down
            ' panels are built here, design time shows the top row only.
            VMenuContainer.RenderControl(writer)
        End If
    End Sub
End Class
