Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' The ToolboxData template is the tag the designer writes when the control is dropped on a page,
''' with {0} replaced by the registered tag prefix. ParseChildren(True, "Horizontal_MenuItems")
''' makes the nested item tags inside the control's tag set that property instead of becoming child
''' controls. The item collection is therefore already filled while the page is parsed, before
''' OnInit reads it.
''' </summary>
<ToolboxData("<{0}:hmc_MenuControl_142 runat=server></{0}:hmc_MenuControl_142>"), _
DefaultProperty("Text"), ParseChildren(True, "Horizontal_MenuItems")> _
Public Class hmc_MenuControl_142
    Inherits System.Web.UI.WebControls.WebControl
    Public contentName As String
    ''' <summary>
    ''' This is the single collection instance for the life of the control. Horizontal_MenuItems
    ''' exposes it, and markup and code add to it rather than replace it.
    ''' </summary>
    Private hmc_MenuItems As New hmc_MenuItem_CollectionEditor

    ''' <summary>
    ''' The same string is written as the z-index of the outer container, of every drop-down panel
    ''' and of every text cell inside a panel, so the bar and its drop-downs share one layer value.
    ''' Like the other string properties it lives in view state, and the setter keeps whatever text
    ''' it is given.
    ''' </summary>
    <Bindable(True), Category("Horizontal Menu Control"), DefaultValue("999"), Localizable(True), Description("Adjust the layer level the menu sits on"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Overloads Property ZIndex() As String
        Get
            ' An unset value reads as an empty string. The designer's DefaultValue of "999" is
            ' metadata only and is never returned here.
            Dim s As String = CStr(ViewState("ZIndex"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ' Storing Nothing leaves an entry that reads back as Nothing, which the getter turns
            ' into an empty string, so clearing the value behaves the same as never setting it.
            ViewState("ZIndex") = Value
        End Set
    End Property

    ''' <summary>
    ''' At runtime and in the preview, a non-empty value adds a one-cell table holding this image
    ''' inside the container, ahead of the menu table. The Image control resolves an app-relative
    ''' "~/" path when it renders, so the URL may be app-relative or absolute.
    ''' </summary>
    <Bindable(True), Category("Horizontal Menu Control"), DefaultValue(""), Browsable(True), Localizable(True), RefreshProperties(RefreshProperties.Repaint), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , Description("Select the Path to your Menu Header Image File, that is displayed on top of the Menu Navigation Control. If left blank, no image will appear")> _
    Public Property MenuHeaderImageURL() As String
        Get
            Dim s As String = CType(ViewState("MenuHeaderImageURL"), String)
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("MenuHeaderImageURL") = Value
        End Set
    End Property

    ''' <summary>
    ''' The value becomes the CSS text-align of the outer container, both in OnInit and in the
    ''' preview, through the same four-way mapping. Only the enum's integer is kept in view state,
    ''' and the getter casts it back.
    ''' </summary>
    <Bindable(True), Category("Horizontal Menu Control"), DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint), _
    Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left")> _
    Public Property MenuAlignment() As _MenuAlignment
        Get
            ' An unset view state entry is Nothing, which converts to 0. An unset alignment
            ' therefore reads as Left, not NotSet.
            Return CType(ViewState("MenuAlignment"), _MenuAlignment)

        End Get
        Set(ByVal Value As _MenuAlignment)
            ViewState("MenuAlignment") = Value
        End Set
    End Property
    ''' <summary>
    ''' Left is 0, so it is also what an unset MenuAlignment returns.
    ''' </summary>
    Public Enum _MenuAlignment As Integer
        Left
        Center
        Right
        ''' <summary>
        ''' NotSet is the fourth member, with the value 3. The getter returns it only when it has
        ''' been assigned explicitly, and both render paths map it to "center", the same as Center.
        ''' </summary>
        NotSet
    End Enum

    ''' <summary>
    ''' Only OnInit reads this property, and only when Enabled is True. The design-time preview
    ''' never links the stylesheet, so its rules do not show on the design surface. Items refer to
    ''' its classes through their own CSS class settings.
    ''' </summary>
    <Bindable(True), Category("Horizontal Menu Control"), DefaultValue(""), Localizable(True), RefreshProperties(RefreshProperties.Repaint), _
    Browsable(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("Select the path to a Seperate CSS StyleSheet file, that your MenuItems will inherit. This StyleSheet will be loaded at run time, and automatically added to your WebForm Header tag")> _
        Public Property CssStyleSheet_Url() As String
        Get
            Dim s As String = CType(ViewState("CssStyleSheet_Url"), String)
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("CssStyleSheet_Url") = Value

        End Set
    End Property

    <Bindable(True), Category("Horizontal Menu Control"), DefaultValue(""), Browsable(True), Localizable(True), RefreshProperties(RefreshProperties.Repaint), _
    Description("Select the path to a Background Image file, that your Menu Container will inherit."), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackgroundImage_Url() As String
        Get
            Dim s As String = CType(ViewState("BackgroundImage_Url"), String)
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

    ''' <summary>
    ''' ParseChildren(True, "Horizontal_MenuItems") makes the control's inner markup fill this
    ''' collection, so the property only needs a getter.
    ''' </summary>
    <Bindable(True), PersistenceMode(PersistenceMode.InnerProperty), Category("Menu Programming"), Description("Enter and program your menu items here, to be displayed by the menu control"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public ReadOnly Property Horizontal_MenuItems() As hmc_MenuItem_CollectionEditor
        Get
            ' The collection lives in a field rather than in view state. Items from markup are
            ' added again each time the page is parsed, while items added in code last only for
            ' the current request and must be added again on every request that should show them.
            Return hmc_MenuItems
        End Get
    End Property


    ''' <summary>
    ''' With no HttpContext, as on the design surface, a separate preview tree is built and written
    ''' directly. Otherwise the children built in OnInit are rendered.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If Me.Context Is Nothing Then
            ' The preview builds and writes its own tree inside Render, so the design surface does
            ' not depend on the children that OnInit builds.
            Me.RenderDesignMode(writer)
        Else
            ' RenderContents writes only the child controls, not the outer tag that a WebControl
            ' normally wraps around them. The control's own ID, CssClass, inline style and
            ' attributes therefore never reach the page, and everything visible comes from the
            ' children built in OnInit.
            Me.RenderContents(writer)
        End If
    End Sub


    ''' <summary>
    ''' The whole runtime tree is built here, during Init. Declarative markup values are already
    ''' applied at this point, but view state has not been loaded and Page_Load has not run.
    ''' Property changes made later in the request therefore never reach the output. When Enabled is
    ''' False, nothing is built and no stylesheet or script is registered.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        ' Handlers of this control's Init event run inside this base call, before the tree is
        ' built, and any children they add are removed by the clear that follows.
        MyBase.OnInit(e)
        ' This starts the tree empty. With ParseChildren(True), inner markup becomes property
        ' values rather than child controls, so nothing parsed is lost.
        Me.Controls.Clear()

        ' Enabled is the inherited WebControl property. When it is False, Render still runs but
        ' RenderContents finds no children, so the control writes no markup at all, not even the
        ' comment literal.
        If Enabled Then
            ' The link is appended to Page.Header, which is Nothing unless the page's head element
            ' has runat="server".
            If CssStyleSheet_Url IsNot String.Empty Then
                ' A new link is created on every request, because header controls added in code
                ' are not kept between requests. Two menus that point at the same stylesheet each
                ' add their own link element, since nothing here looks for an existing one.
                Dim cssLink As New System.Web.UI.HtmlControls.HtmlLink
                cssLink.Attributes.Add("type", "text/css")
                cssLink.Attributes.Add("rel", "stylesheet")
                cssLink.Attributes.Add("href", CssStyleSheet_Url)
                Me.Page.Header.Controls.Add(cssLink)
            End If

            'Add JQuery Script's for Page Rendering
            Dim sm = Me.Page.ClientScript
            ' Using this control's own type makes GetWebResourceUrl look the resource up in the
            ' assembly that contains this class. The resource must also be declared with a
            ' WebResource assembly attribute, or the resource handler will not serve it.
            Dim csType = Me.GetType
            ' The check is made by type and key, so several menus on one page register the include
            ' only once. The key must be the same in both calls.
            If Not sm.IsClientScriptIncludeRegistered(csType, "jquery.hmc.js") Then
                ' The second argument is the name of the embedded resource, namespace first, then
                ' file name.
                sm.RegisterClientScriptInclude("jquery.hmc.js", sm.GetWebResourceUrl(csType, "MenuControl.jquery.hmc.js"))
            End If

            ' This is the same instance as the backing field, so reading it here sees every item
            ' the markup parser added. The parser fills inner properties while it builds the
            ' control, which happens before Init.
            Dim menuItems As hmc_MenuItem_CollectionEditor = Horizontal_MenuItems
            ' The count is taken once. Both passes below loop from 0 to this count minus one and
            ' index the collection directly, so the collection must keep the same items while the
            ' tree is being built.
            Dim menuItemCount As Integer = menuItems.GetCount
            Dim groupItemCount As Integer = 0
            ' Height.Value is 0 when Height is unset. The double is rounded to an integer here.
            Dim menuHeight As Integer = Convert.ToInt32(Height.Value)
            Dim group_items_rendered_tally As Integer = 0

            ' Each of these locals is overwritten from the current item at the top of every turn
            ' of the first pass. Assigning Nothing to an Integer or Boolean local gives 0 or
            ' False, so these initialisers only set the default values of their types.
            Dim label_Name As String = Nothing
            Dim label_Value As String = Nothing
            Dim buttonStyle As String = Nothing
            Dim ishyperlink_To As Boolean = Nothing
            Dim NavigateUrl As String = Nothing
            Dim URLTarget As String = Nothing
            Dim css As String = Nothing
            Dim fontBold As Boolean = Nothing
            Dim fontColor As String = Nothing
            Dim backgroundColor As String = Nothing
            Dim groupItems As Integer
            Dim offSetX As Integer = Nothing
            Dim offsetY As Integer = Nothing
            Dim showUnderline As Boolean = Nothing
            Dim itemHeight As Integer = Nothing
            Dim itemWidth As Integer = Nothing
            Dim icon_Url As String
            Dim text_Alignment As String
            Dim image_Url As String
            Dim rollOver_ImageUrl As String
            Dim rollOver_FontColor As String
            Dim rollOver_BackgroundColor As String
            Dim group_items As Group_CollectionEditor

            ' These hold the current item's panel settings. The first pass reads six of them. The
            ' second pass reads all eight, including cell spacing and cell padding, and is the
            ' only pass that uses them to build a panel.
            Dim group_PanelCss As String = Nothing
            Dim group_PanelHeight As Integer = Nothing
            Dim group_PanelWidth As Integer = Nothing
            Dim group_PanelOffSetX As Integer = Nothing
            Dim group_PanelOffSetY As Integer = Nothing
            Dim group_PanelBackgroundColor As String = Nothing
            Dim group_PanelCellSpacing As Integer = Nothing
            Dim group_PanelCellPadding As Integer = Nothing

            '--------------- Start Code ------------------

            Dim menuAlignment_String As String = Nothing
            ' NotSet and any unknown value centre the menu. Because of the getter, an alignment
            ' that was never set renders as left.
            Select Case Me.MenuAlignment
                Case _MenuAlignment.Left
                    menuAlignment_String = "left"
                Case _MenuAlignment.Center
                    menuAlignment_String = "center"
                Case _MenuAlignment.Right
                    menuAlignment_String = "right"
                Case _MenuAlignment.NotSet
                    menuAlignment_String = "center"
                ' Case Else catches integers outside 0 to 3, which can reach view state only
                ' through a cast in code. Such values are centred, like NotSet.
                Case Else
                    menuAlignment_String = "center"
            End Select

            'Add a Comment into the Rendered Control
            Dim hmcComments As New LiteralControl
            ' A LiteralControl writes its Text without encoding, so this HTML comment reaches the
            ' page exactly as written. Because it is added first, it is rendered before the
            ' container and every panel. The text is fixed and differs from the one the preview
            ' builds.
            hmcComments.Text = "<!-- cyneVik.menu HMC V1.5.0.0 for ASP.NET -->" & vbNewLine
            Me.Controls.Add(hmcComments)

            ' The container's ID is set normally, so its client id gains the naming-container
            ' prefix, unlike the raw ids on items and panels.
            Dim menuContainer As New Panel
            With menuContainer
                .ID = Me.ID & "_panelHMC"
                .Visible = Me.Visible
                .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                ' Unit.ToString keeps the unit, for example "300px" or "100%". An unset Width
                ' gives an empty string.
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                ' Height.ToString keeps the unit, for example "30px". Elsewhere the code uses
                ' Height.Value, the bare number without its unit. A height of "10em" therefore
                ' passes 10 to the scripts and to the panel-height sum, not a pixel figure.
                .Style.Add(HtmlTextWriterStyle.Height, Height.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, menuAlignment_String)

            End With
            ' The container is added after the comment literal. The drop-down panels and the
            ' hidden state panel are added to Me.Controls later, so on the page they follow the
            ' container rather than sitting inside it.
            Me.Controls.Add(menuContainer)

            ' The header image table is built only when a URL is set, and it always sits above the
            ' menu row.
            If MenuHeaderImageURL <> "" Then
                ' The header table has zero cell padding and spacing, so the image sits directly
                ' in its single cell.
                Dim staticMenuImage As New Table
                With staticMenuImage
                    .CellPadding = 0
                    .CellSpacing = 0
                    ' The header table takes the same CSS width string as the container and the
                    ' menu table, so all three line up when Width is set.
                    .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                    ' BackColor is a Color. When it is unset it is Color.Empty, and the table then
                    ' writes no background colour.
                    .BackColor = Me.BackColor
                End With
                menuContainer.Controls.Add(staticMenuImage)
                Dim staticMenuItemsRow As New TableRow
                staticMenuImage.Controls.Add(staticMenuItemsRow)
                Dim staticMenuImageCell As New TableCell
                staticMenuItemsRow.Controls.Add(staticMenuImageCell)
                Dim staticMenuImage_Image As New Image
                With staticMenuImage_Image
                    .ImageAlign = ImageAlign.Middle
                    .ImageUrl = MenuHeaderImageURL
                End With
                staticMenuImageCell.Controls.Add(staticMenuImage_Image)
            End If

            ' The menu table also uses zero padding and spacing, so neighbouring item cells touch,
            ' and any gap between items comes only from the items' own sizes and CSS classes.
            Dim menuTable As New Table
            With menuTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .BackColor = Me.BackColor
                ' The border attribute is written explicitly as "0". The Table's BorderWidth is
                ' not set, so no border style is emitted for the bar itself.
                .Attributes.Add("border", "0")
            End With
            menuContainer.Controls.Add(menuTable)

            ' The bar has a single row, and each top-level item adds one cell to it, so items
            ' always sit side by side, however many there are.
            Dim menuRow As New TableRow
            menuTable.Controls.Add(menuRow)

            '------------- Check For Menu Items and Create Spacing Cell if no Menu Items are present

            If menuItemCount = 0 Then
                ' With no items, a single placeholder cell keeps the row non-empty. It has a fixed
                ' id and visible placeholder text.
                Dim emptyTable As New TableCell
                With emptyTable
                    .Attributes.Add("id", "_td_Horizontal_Spacer")
                    .Text = "Horizontal_MenuControl_142"
                End With
                menuRow.Controls.Add(emptyTable)
            Else

                '-------------- Menu Loop starts here ... One Loop for all Menu Item Cells ---------
                '-------------- Here we set the Header and Set the Main Menu ----------------------
                Dim menuCount As Integer = 0

                ' This is the first of two passes over the same items. It builds every top-level
                ' cell, and the next pass builds the drop-down panels. Because both walk the items
                ' in the same order, index n pairs "<ID>_hmcI<n>" with "<ID>_hmcG<n>". For ID
                ' "Menu1" and the third item these are "Menu1_hmcI2" and "Menu1_hmcG2".
                Do While menuCount <= menuItemCount - 1
                    label_Name = menuItems(menuCount).Name
                    label_Value = menuItems(menuCount).Value
                    buttonStyle = menuItems(menuCount).ButtonStyle
                    ' This flag decides between a static element and a HyperLink for every button
                    ' style. Only the HyperLink branches give the element the "<ID>_hmcI<n>" id
                    ' and attach mouse handlers, so no handler on a non-link item refers to its
                    ' panel, even when the item has group entries.
                    ishyperlink_To = menuItems(menuCount).MenuItem_IsHyperLink
                    NavigateUrl = menuItems.Item(menuCount).MenuItem_Url
                    URLTarget = menuItems.Item(menuCount).MenuItem_URL_Target
                    css = menuItems(menuCount).MenuItem_Css
                    fontBold = menuItems(menuCount).MenuItem_FontBold
                    fontColor = menuItems(menuCount).MenuItem_FontColor
                    backgroundColor = menuItems(menuCount).MenuItem_BackgroundColor
                    offSetX = menuItems(menuCount).MenuItem_OffSet_X
                    offsetY = menuItems(menuCount).MenuItem_OffSet_Y
                    showUnderline = menuItems(menuCount).MenuItem_ShowUnderline
                    itemHeight = menuItems(menuCount).MenuItem_ItemHeight
                    itemWidth = menuItems(menuCount).MenuItem_ItemWidth
                    icon_Url = menuItems(menuCount).MenuItem_Icon_Url
                    text_Alignment = menuItems.Item(menuCount).MenuItem_Text_Alignment
                    image_Url = menuItems(menuCount).MenuItem_Image_Url
                    rollOver_ImageUrl = menuItems(menuCount).MenuItem_RollOver_ImageUrl
                    rollOver_FontColor = menuItems(menuCount).MenuItem_RollOver_FontColor
                    rollOver_BackgroundColor = menuItems(menuCount).MenuItem_RollOver_BackgroundColor
                    ' This count comes from Count, and only the TextButton style tests it. The
                    ' other link styles test groupItemCount, which is read through GetCount a few
                    ' lines below.
                    groupItems = menuItems(menuCount).Horizontal_GroupItems.Count

                    ' A hyperlink with no text gets a placeholder made of an underscore and its
                    ' index, so the anchor has something to show. For example, the fourth item
                    ' becomes "_3".
                    If label_Value = "" And ishyperlink_To = True Then
                        label_Value = "_" & menuCount.ToString
                    End If

                    Dim new_URLtarget As String = Nothing
                    ' Unknown targets and the Self_depreciated option both give "_self".
                    Select Case URLTarget
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget.None
                            new_URLtarget = "_self"
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._blank
                            new_URLtarget = "_blank"
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._parent
                            new_URLtarget = "_parent"
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._search
                            new_URLtarget = "_search"
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._self
                            new_URLtarget = "_self"
                        Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._top
                            new_URLtarget = "_top"
                        Case Else
                            new_URLtarget = "_self"
                    End Select

                    Dim new_TextAlignment As String = Nothing
                    ' Top-level items fall back to left. Group items fall back to center.
                    Select Case text_Alignment
                        Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Left
                            new_TextAlignment = "left"
                        Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Center
                            new_TextAlignment = "center"
                        Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Right
                            new_TextAlignment = "right"
                        Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.NotSet
                            new_TextAlignment = "left"
                        Case Else
                            new_TextAlignment = "left"
                    End Select

                    ' Panel settings are read here as well as in the second pass, which reads them
                    ' again before building each panel.
                    group_items = menuItems(menuCount).Horizontal_GroupItems
                    groupItemCount = group_items.GetCount

                    group_PanelCss = menuItems(menuCount).Group_PanelCss
                    group_PanelHeight = menuItems(menuCount).Group_PanelHeight
                    group_PanelWidth = menuItems(menuCount).Group_PanelWidth
                    group_PanelOffSetX = menuItems(menuCount).Group_PanelOffSetX
                    group_PanelOffSetY = menuItems(menuCount).Group_PanelOffSetY
                    group_PanelBackgroundColor = menuItems(menuCount).Group_PanelBackgroundColor

                    ' The cell takes the item's CSS class and pixel size, and the element placed
                    ' inside it gets the same class again. One CSS rule for that class therefore
                    ' styles both the table cell and the label, link or image within it.
                    Dim menuCell As New TableCell
                    With menuCell
                        .CssClass = css
                        ' Sizes are written in pixels straight from the item. An item height of 40
                        ' and a width of 120 give "height:40px" and "width:120px", and a value
                        ' left at 0 writes "0px".
                        .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                        .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, new_TextAlignment)
                    End With
                    menuRow.Controls.Add(menuCell)

                    ' buttonStyle is a string compared against the option values. A value that
                    ' matches no case leaves the cell added above empty.
                    Select Case buttonStyle
                        Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.TextButton
                            If ishyperlink_To = False Then
                                ' Without a link, the text is a plain span. It gets no id and no
                                ' mouse handlers, so it neither opens a panel nor changes colour
                                ' on hover.
                                Dim menuLabel As New Label
                                With menuLabel
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    .Font.Underline = showUnderline
                                    ' Adding a key that is already in the style collection
                                    ' replaces its value, so together with the line above this
                                    ' still leaves a single color entry.
                                    If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    ' Label writes its Text without HTML encoding, so any markup
                                    ' in the item's value is rendered as markup rather than shown
                                    ' as text.
                                    .Text = label_Value

                                End With
                                menuCell.Controls.Add(menuLabel)
                            Else
                                Dim menuLink As New HyperLink
                                With menuLink
                                    ' The id is set as a raw attribute rather than through ID, so
                                    ' it reaches the page exactly as built, with no
                                    ' naming-container prefix. It must equal the first string
                                    ' handed to the panel script below.
                                    .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .Font.Underline = showUnderline
                                    .Text = label_Value
                                    ' HyperLink resolves an app-relative "~/" NavigateUrl when it
                                    ' writes href. With an empty NavigateUrl, no href is written
                                    ' and the anchor does not navigate.
                                    .NavigateUrl = NavigateUrl
                                    .Target = new_URLtarget
                                    If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    ' The handlers are added only when the item has sub-links.
                                    ' Without them the link is plain navigation.
                                    If groupItems > 0 Then
                                        ' The third argument is the control's own height, emitted
                                        ' unquoted as a number. An unset Height gives 0. Both
                                        ' handlers pass the item id first and the panel id second.
                                        .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', " & Height.Value.ToString & ");")
                                        ' For ID "Menu1", the first item and a control Height of
                                        ' 30px, this writes
                                        ' hmc_Hide_GroupPanel_JQuery('Menu1_hmcI0', 'Menu1_hmcG0',
                                        ' 30); and the mouse-over handler above differs only in
                                        ' the function name.
                                        .Attributes.Add("onmouseout", "hmc_Hide_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', " & Height.Value.ToString & ");")
                                    End If
                                End With
                                ' The link goes inside the item's cell, so the "_hmcI<n>" id sits
                                ' on the anchor, not on the table cell.
                                menuCell.Controls.Add(menuLink)
                            End If
                        Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.TextButton_RollOver
                            If ishyperlink_To = False Then
                                ' Unlike the TextButton style, this label gets no height or width,
                                ' so it sizes to its text. Only the link branch below sets a pixel
                                ' size.
                                Dim menuLabel As New Label
                                With menuLabel
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    .Text = label_Value
                                End With
                                menuCell.Controls.Add(menuLabel)
                            Else
                                Dim menuLink As New HyperLink
                                With menuLink
                                    ' The id has the same form as in the TextButton style, so the
                                    ' same show and hide scripts work with either style.
                                    .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .Font.Underline = showUnderline
                                    If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                    If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                    ' Bold is written as a font-weight entry in the inline style,
                                    ' next to the colours, rather than through Font.Bold.
                                    If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                    .Text = label_Value
                                    .NavigateUrl = NavigateUrl
                                    .Target = new_URLtarget
                                    ' Here the height argument is the item's own height, wrapped
                                    ' in quotes, unlike the Text style, which passes the control's
                                    ' height as a bare number.
                                    If groupItemCount > 0 Then
                                        'Change BackgroundColor and Font Color based on RollOver_BackGroundcolor, RollOver_FontColor, rollOver_FontColor
                                        .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "'); hmc_ChangeColors_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & rollOver_FontColor & "', '" & rollOver_BackgroundColor & "');")
                                        ' JavaScript names are case-sensitive. The restore
                                        ' function is called with a lowercase "query" in its name,
                                        ' while the change function uses "JQuery", so the included
                                        ' script must define each name with exactly this spelling.
                                        ' For ID "Menu1", the second item, height 25 and colours
                                        ' "#000" and "#fff", the tail of this handler reads
                                        ' hmc_RestoreColors_Jquery('Menu1_hmcI1', '#000',
                                        ' '#fff');.
                                        .Attributes.Add("onmouseout", "hmc_Hide_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "'); hmc_RestoreColors_Jquery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & fontColor & "', '" & backgroundColor & "');")
                                    Else
                                        ' Without a panel, hover only swaps colours. The mouse-out
                                        ' call restores the item's own font and background
                                        ' colours, so an item with no colours set is restored to
                                        ' empty values.
                                        .Attributes.Add("onmouseover", "hmc_ChangeColors_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & rollOver_FontColor & "', '" & rollOver_BackgroundColor & "');")
                                        .Attributes.Add("onmouseout", "hmc_RestoreColors_Jquery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & fontColor & "', '" & backgroundColor & "');")
                                    End If

                                End With
                                menuCell.Controls.Add(menuLink)
                            End If
                        Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.ImageButton
                            If ishyperlink_To = False Then
                                ' The item's value is used only as the image's alt text. The image
                                ' gets no id and no handler.
                                Dim menuImage As New Image
                                With menuImage
                                    .AlternateText = label_Value
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .ImageAlign = ImageAlign.Middle
                                    .ImageUrl = image_Url
                                End With
                                menuCell.Controls.Add(menuImage)
                            Else
                                Dim menuLink As New HyperLink
                                With menuLink
                                    ' Image links carry the "_hmcI<n>" id as well, so the show and
                                    ' hide scripts can find the anchor by the same name pattern as
                                    ' the text links.
                                    .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .NavigateUrl = NavigateUrl
                                    .Target = new_URLtarget
                                    ' With ImageUrl set, HyperLink also resolves an app-relative
                                    ' "~/" image path when it writes the img inside the anchor.
                                    .ImageUrl = image_Url
                                    ' With ImageUrl set, the HyperLink renders an img and uses
                                    ' Text as its alternate text instead of showing it.
                                    .Text = label_Value
                                    ' When the item has group entries, mouse-over shows the panel,
                                    ' and mouse-out hides it and applies the item's own font and
                                    ' background colours. With no group entries, no handlers are
                                    ' attached and the image link only navigates.
                                    If groupItemCount > 0 Then
                                        .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "');")
                                        .Attributes.Add("onmouseout", "hmc_Hide_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "'); hmc_RestoreColors_Jquery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & fontColor & "', '" & backgroundColor & "');")
                                    End If
                                End With
                                menuCell.Controls.Add(menuLink)
                            End If
                        Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.RollOver_ImageButton
                            If ishyperlink_To = False Then
                                ' Without a link, the rollover style renders a still image with no
                                ' id and no swap handlers, so it looks and behaves the same as the
                                ' ImageButton style.
                                Dim rollOver As New Image
                                With rollOver
                                    .AlternateText = label_Value
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .ImageAlign = ImageAlign.Middle
                                    .ImageUrl = image_Url
                                End With
                                menuCell.Controls.Add(rollOver)
                            Else
                                Dim menuLink As New HyperLink
                                With menuLink
                                    .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                    .CssClass = css
                                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                    .NavigateUrl = NavigateUrl
                                    .Target = new_URLtarget
                                    .Text = label_Value
                                    ' On this style the panel handlers sit on the link and the
                                    ' swap handlers sit on the image inside it. Mouse events on
                                    ' the image bubble up to the anchor, so hovering the image
                                    ' both swaps the picture and shows the panel.
                                    If groupItemCount > 0 Then
                                        .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "');")
                                        .Attributes.Add("onmouseout", "hmc_Hide_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "');")
                                    End If
                                End With
                                menuCell.Controls.Add(menuLink)

                                Dim menuRollOverImage = New Image
                                ' The swapped image carries its own id, "<ID>_hmcROI<n>", because
                                ' the rollover handlers sit on the image and not on the link.
                                menuRollOverImage.Attributes.Add("id", Me.ID & "_hmcROI" & menuCount.ToString)
                                menuRollOverImage.AlternateText = label_Value
                                menuRollOverImage.ImageUrl = image_Url
                                menuRollOverImage.ImageAlign = ImageAlign.Middle
                                If rollOver_ImageUrl <> "" Then
                                    ' The script sets the image source directly, and "~" is
                                    ' resolved only for server-side URLs, so it is resolved here.
                                    ' For example, "~/img/a.png" becomes "/img/a.png" at the site
                                    ' root.
                                    menuRollOverImage.Attributes.Add("onmouseover", "hmc_SwapImage_JQuery('" & Me.ID & "_hmcROI" & menuCount.ToString & "', '" & ResolveUrl(rollOver_ImageUrl) & "');")
                                End If
                                ' Mouse-out puts the base image back only when one is set.
                                ' ResolveUrl keeps the application path, so in an application at
                                ' "/shop", "~/img/a.png" becomes "/shop/img/a.png".
                                If image_Url <> "" Then
                                    menuRollOverImage.Attributes.Add("onmouseout", "hmc_RestoreImage_JQuery('" & Me.ID & "_hmcROI" & menuCount.ToString & "', '" & ResolveUrl(image_Url) & "');")
                                End If
                                ' Once the link has a child control, that child renders in place
                                ' of the link's Text. The label value then shows only as the
                                ' image's alternate text.
                                menuLink.Controls.Add(menuRollOverImage)
                            End If
                    End Select

                    ' The index advances on every turn, including turns whose button style matched
                    ' no case.
                    menuCount += 1

                Loop

                '-------------------- Set the Group Panels ------------------------
                Dim group_item_Name As String = Nothing
                ' These locals belong to the second pass and hold one group item's settings. Each
                ' is overwritten at the top of the inner loop for every group item, before that
                ' item's row is built.
                Dim group_item_Value As String = Nothing
                Dim group_item_Is_Hyperlink As Boolean = Nothing
                Dim group_item_NavigateUrl As String = Nothing
                Dim group_item_URLTarget As String = Nothing
                Dim group_item_CSS As String = Nothing
                Dim group_item_Font_Bold As Boolean = Nothing
                Dim group_item_Font_Color As String = Nothing
                Dim group_item_Background_Color As String
                Dim Group_item_OffSet_X As Integer = Nothing
                Dim Group_item_OffSet_Y As Integer = Nothing
                Dim group_item_Show_Underline As Boolean = Nothing
                Dim group_item_Item_Height As Integer = Nothing
                Dim group_item_Item_Width As Integer = Nothing
                Dim group_item_Icon_Url As String
                Dim group_item_Text_Alignment As String
                Dim group_item_Image_Url As String
                Dim group_item_RollOver_ImageUrl As String
                Dim group_item_RollOver_BackgroundColor As String
                Dim group_item_RollOver_FontColor As String

                Dim group_Panel_OffSetX As Integer = Nothing
                Dim group_Panel_OffSetY As Integer = Nothing
                ' j indexes the group items of the current panel and is reset to 0 before each
                ' panel's inner loop.
                Dim j As Integer = Nothing

                ' The index is reset to 0 so that the second pass starts again from the first
                ' item.
                menuCount = 0
                Do While menuCount <= menuItemCount - 1

                    group_items = menuItems(menuCount).Horizontal_GroupItems
                    groupItemCount = group_items.GetCount

                    group_PanelCss = menuItems(menuCount).Group_PanelCss
                    group_PanelHeight = menuItems(menuCount).Group_PanelHeight
                    group_PanelWidth = menuItems(menuCount).Group_PanelWidth
                    group_PanelOffSetX = menuItems(menuCount).Group_PanelOffSetX
                    group_PanelOffSetY = menuItems(menuCount).Group_PanelOffSetY
                    group_PanelBackgroundColor = menuItems(menuCount).Group_PanelBackgroundColor
                    ' Cell spacing and padding are read only in this pass, because only the
                    ' panel's table uses them.
                    group_PanelCellSpacing = menuItems(menuCount).Group_PanelCellSpacing
                    group_PanelCellPadding = menuItems(menuCount).Group_PanelCellPadding

                    ' Items without group entries are skipped, so panel ids can have gaps. With
                    ' three items of which only the second has group entries, the only panel
                    ' written is "<ID>_hmcG1", and no panel exists for the first or third item.
                    If groupItemCount > 0 Then

                        ' This tracks the tallest drop-down plus the bar. With Height 30px,
                        ' menuHeight starts at 30; a 100px panel exceeds 30 + 30 = 60, so
                        ' menuHeight becomes 130.
                        If group_PanelHeight > (menuHeight + Height.Value) Then
                            menuHeight = CInt(group_PanelHeight + Height.Value)
                        End If

                        ' Each drop-down is added to Me.Controls as a sibling of the menu
                        ' container, not inside the bar's table. It starts with display:none and
                        ' absolute positioning, so it takes no layout space until the client
                        ' script shows and places it.
                        Dim groupPanel As New Panel
                        With groupPanel
                            ' The panel id is a raw attribute, so it stays exactly "<ID>_hmcG<n>"
                            ' and matches the panel id written into the item's mouse handlers in
                            ' the first pass.
                            .Attributes.Add("id", Me.ID & "_hmcG" & menuCount.ToString)
                            ' The panel always gets the fixed class "_groupPanel". The item's own
                            ' Group_PanelCss is applied to the table inside it instead, so styles
                            ' for one particular drop-down belong on that table.
                            .CssClass = "_groupPanel"
                            ' The panel's size comes straight from the item's Group_PanelHeight
                            ' and Group_PanelWidth in pixels. For example, 150 and 200 give
                            ' "height:150px" and "width:200px", and the table inside repeats both
                            ' values.
                            .Style.Add(HtmlTextWriterStyle.Height, group_PanelHeight & "px")
                            .Style.Add(HtmlTextWriterStyle.Width, group_PanelWidth & "px")
                            ' The panel uses the control's ZIndex, the same layer value as the
                            ' container.
                            .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                            ' Absolute positioning lets the drop-down overlay the page content
                            ' under the bar instead of pushing it down.
                            .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                            .Style.Add(HtmlTextWriterStyle.Display, "none")
                            ' Every panel gets a fixed 7px bottom padding, whatever the item's
                            ' settings.
                            .Style.Add(HtmlTextWriterStyle.PaddingBottom, "7px")
                        End With
                        Me.Controls.Add(groupPanel)

                        Dim groupTable As New Table()
                        With groupTable
                            ' An Integer assigned to a Unit property becomes a pixel unit, so a
                            ' panel width of 200 gives the table a width of 200px.
                            .Width = group_PanelWidth
                            ' CellPadding and CellSpacing are written as table attributes. A Table
                            ' leaves an attribute out when its value is -1, the default, and
                            ' writes 0 as "0".
                            .CellPadding = group_PanelCellPadding
                            .CellSpacing = group_PanelCellSpacing
                            ' A Color compared with Nothing is compared with Color.Empty. The 1px
                            ' solid border is therefore drawn only when the control's BorderColor
                            ' has been set.
                            If BorderColor <> Nothing Then
                                .BorderColor = BorderColor
                                .BorderStyle = BorderStyle.Solid
                                .BorderWidth = 1
                            End If
                            If group_PanelCss <> "" Then .CssClass = group_PanelCss
                            If group_PanelBackgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_PanelBackgroundColor)
                            ' The table is anchored at the panel's top-left corner, so the panel's
                            ' own position alone places the drop-down.
                            .Style.Add(HtmlTextWriterStyle.Position, "relative")
                            .Style.Add(HtmlTextWriterStyle.Left, "0px")
                            .Style.Add(HtmlTextWriterStyle.Top, "0px")
                            .Style.Add(HtmlTextWriterStyle.Height, group_PanelHeight & "px")
                        End With
                        groupPanel.Controls.Add(groupTable)

                        ' The outer table has one row and one cell, and that cell holds the inner
                        ' table whose rows are the group items. The outer table's border,
                        ' background and padding therefore surround the whole list.
                        Dim groupRow As New TableRow
                        groupTable.Controls.Add(groupRow)

                        Dim groupCell As New TableCell
                        With groupCell
                            ' Top alignment keeps a short list at the top of a panel that is
                            ' taller than its items.
                            .VerticalAlign = VerticalAlign.Top
                        End With
                        groupRow.Controls.Add(groupCell)

                        ' The inner table gets one row per group item, each with a text cell and,
                        ' for links, an icon cell.
                        Dim groupCell_Inner As New Table
                        ' The inner table has zero padding and spacing, so space between rows
                        ' comes from the cells' own sizes and classes.
                        With groupCell_Inner
                            .CellPadding = 0
                            .CellSpacing = 0
                            .Style.Add(HtmlTextWriterStyle.Width, group_item_Item_Width & "px")
                        End With
                        groupCell.Controls.Add(groupCell_Inner)

                        '----------Within Each Group, there exist's a collectionedItem that contains all Group Items Loop starts here 
                        ' setup points for group Item Loop

                        j = 0
                        ' This runs once per group item. An empty collection never reaches this
                        ' point, because of the count check above.
                        Do While j <= groupItemCount - 1

                            ' The item's Name is used only for a non-link item, where it becomes
                            ' the label's server ID. Link items are found by their generated id
                            ' instead.
                            group_item_Name = group_items(j).Name
                            group_item_Value = group_items(j).Value
                            ' Group_IsHyperLink is decided separately for each group item, so one
                            ' panel can mix links, which get an icon cell and colour handlers,
                            ' with plain labels, which get neither.
                            group_item_Is_Hyperlink = group_items(j).Group_IsHyperLink
                            group_item_NavigateUrl = group_items(j).Group_Url
                            group_item_URLTarget = group_items(j).Group_URL_Target
                            group_item_CSS = group_items(j).Group_Css
                            group_item_Font_Bold = group_items(j).Group_FontBold
                            group_item_Font_Color = group_items(j).Group_FontColor
                            group_item_Background_Color = group_items(j).Group_BackgroundColor
                            Group_item_OffSet_X = group_items(j).Group_OffSet_X
                            Group_item_OffSet_Y = group_items(j).Group_OffSet_Y
                            group_item_Show_Underline = group_items(j).Group_ShowUnderline
                            ' Item height and width size the text cell and the link in pixels. For
                            ' link items the height also sizes the icon cell.
                            group_item_Item_Height = group_items(j).Group_ItemHeight
                            group_item_Item_Width = group_items(j).Group_ItemWidth
                            group_item_Icon_Url = group_items(j).Group_Icon_Url
                            group_item_Text_Alignment = group_items(j).Group_Text_Alignment
                            group_item_Image_Url = group_items(j).Group_Image_Url
                            group_item_RollOver_ImageUrl = group_items(j).Group_RollOver_ImageUrl
                            group_item_RollOver_BackgroundColor = group_items(j).Group_RollOver_BackgroundColor
                            group_item_RollOver_FontColor = group_items(j).Group_RollOver_FontColor

                            '------------------- Set new values for TextAlignment and URLTarget -----------------

                            Dim group_item_new_TextAlign As String = Nothing
                            ' Group items fall back to center, whereas top-level items fall back
                            ' to left.
                            Select Case group_item_Text_Alignment
                                Case GroupMenuItems._Group_TextAlignment.Left
                                    group_item_new_TextAlign = "left"
                                Case GroupMenuItems._Group_TextAlignment.Center
                                    group_item_new_TextAlign = "center"
                                Case GroupMenuItems._Group_TextAlignment.Right
                                    group_item_new_TextAlign = "right"
                                Case GroupMenuItems._Group_TextAlignment.NotSet
                                    group_item_new_TextAlign = "center"
                                Case Else
                                    group_item_new_TextAlign = "center"
                            End Select

                            Dim groupItem_URLTarget As String = Nothing
                            ' Group targets follow the same mapping as top-level targets: None,
                            ' _self and any unknown value all give "_self".
                            Select Case group_item_URLTarget
                                Case GroupMenuItems._Group_URLTarget.None
                                    groupItem_URLTarget = "_self"
                                Case GroupMenuItems._Group_URLTarget._blank
                                    groupItem_URLTarget = "_blank"
                                Case GroupMenuItems._Group_URLTarget._parent
                                    groupItem_URLTarget = "_parent"
                                Case GroupMenuItems._Group_URLTarget._search
                                    groupItem_URLTarget = "_search"
                                Case GroupMenuItems._Group_URLTarget._self
                                    groupItem_URLTarget = "_self"
                                Case GroupMenuItems._Group_URLTarget._top
                                    groupItem_URLTarget = "_top"
                                Case Else
                                    groupItem_URLTarget = "_self"
                            End Select

                            ' There is one row per group item, appended in collection order, so
                            ' item j becomes row j+1 of the inner table and its link id ends in
                            ' "MI<j>".
                            Dim groupToggle As New TableRow
                            groupCell_Inner.Controls.Add(groupToggle)

                            Dim groupToggleCell As New TableCell
                            With groupToggleCell
                                ' The cell's Text is used only when the cell has no child
                                ' controls. The link or label added below renders instead of it.
                                .Text = group_item_Value
                                ' The text cell and the link or label inside it share the item's
                                ' CSS class, so one rule styles both.
                                .CssClass = group_item_CSS
                                .Style.Add(HtmlTextWriterStyle.Width, group_item_Item_Width.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Height, group_item_Item_Height.ToString & "px")
                                .Style.Add("nowrap", "nowrap")
                                .VerticalAlign = VerticalAlign.Middle
                                ' Each text cell also gets the control's ZIndex, the same value as
                                ' its panel.
                                .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                                .Style.Add(HtmlTextWriterStyle.TextAlign, group_item_new_TextAlign)
                            End With
                            groupToggle.Controls.Add(groupToggleCell)

                            '--------------- Set If labelname equals Hyperlink
                            If group_item_Is_Hyperlink = True Then

                                Dim groupLink As New HyperLink
                                With groupLink
                                    ' Group link ids follow "<ID>_hmcG<n>MI<j>". For example,
                                    ' "Menu1_hmcG2MI0" is the first link in the third panel, and
                                    ' the colour handlers receive the same string.
                                    .Attributes.Add("id", Me.ID & "_hmcG" & menuCount.ToString & "MI" & j.ToString)
                                    .CssClass = group_item_CSS
                                    ' HyperLink resolves an app-relative "~/" group URL when it
                                    ' writes href, and an empty URL gives an anchor with no href.
                                    .NavigateUrl = group_item_NavigateUrl
                                    .Target = groupItem_URLTarget
                                    .Font.Underline = showUnderline
                                    ' An Integer assigned to a Unit property gives pixels, so an
                                    ' item height of 24 writes a 24px height on the anchor,
                                    ' matching the cell's height style.
                                    .Height = group_item_Item_Height
                                    .Width = group_item_Item_Width
                                    ' Unlike the top-level items, these colours are added whether
                                    ' or not they are empty. The same two values are what the
                                    ' mouse-out handler puts back.
                                    .Style.Add(HtmlTextWriterStyle.Color, group_item_Font_Color)
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_item_Background_Color)
                                    ' Hover applies the rollover colours, and mouse-out puts back
                                    ' the item's own colours. All values are placed inside
                                    ' single-quoted script arguments, so they must not contain a
                                    ' single quote.
                                    .Attributes.Add("onmouseover", "hmc_ChangeColors_JQuery('" & Me.ID & "_hmcG" & menuCount.ToString & "MI" & j.ToString & "', '" & group_item_RollOver_FontColor & "', '" & group_item_RollOver_BackgroundColor & "')")
                                    ' For ID "Menu1" and the first link in the third panel, with
                                    ' colours "#333" and "#eee", this handler reads
                                    ' hmc_RestoreColors_Jquery('Menu1_hmcG2MI0', '#333', '#eee').
                                    .Attributes.Add("onmouseout", "hmc_RestoreColors_Jquery('" & Me.ID & "_hmcG" & menuCount.ToString & "MI" & j.ToString & "', '" & group_item_Font_Color & "', '" & group_item_Background_Color & "')")
                                End With
                                groupToggleCell.Controls.Add(groupLink)


                                '-------------- Begin setup for ImageAlignment Slot that should match height of img

                                Dim groupToggleImageCell As New TableCell
                                With groupToggleImageCell
                                    ' The icon column is fixed at 16 pixels, set both through the
                                    ' cell's Width property and as an inline width style.
                                    .Width = 16
                                    .Style.Add(HtmlTextWriterStyle.Width, "16px")
                                    .Style.Add(HtmlTextWriterStyle.Height, group_item_Item_Height.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                                    .VerticalAlign = VerticalAlign.Middle
                                    ' The icon cell's z-index is the fixed value "1000",
                                    ' independent of the ZIndex property used for the text cell
                                    ' and the panel.
                                    .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                                End With
                                ' The icon cell follows the text cell in the same row, so icons
                                ' sit to the right of the link. Non-link items get no icon cell,
                                ' so their rows have a single cell.
                                groupToggle.Controls.Add(groupToggleImageCell)

                                ' Comparing a String with Nothing in VB treats Nothing as "", so
                                ' both Nothing and an empty URL skip the icon.
                                If group_item_Icon_Url <> Nothing Then

                                    Dim hmc_gt_icon_image As New Image
                                    With hmc_gt_icon_image
                                        ' The Image control resolves an app-relative "~/" icon
                                        ' path when it renders.
                                        .ImageUrl = group_item_Icon_Url
                                        .ImageAlign = ImageAlign.Middle
                                    End With
                                    groupToggleImageCell.Controls.Add(hmc_gt_icon_image)

                                End If

                                ' ------------------ Continue setup for Cell to contain Button Image.
                                If group_item_Image_Url IsNot Nothing Then
                                    ' ResolveUrl turns an app-relative path into one that starts
                                    ' with the application path. For example, "~/img/b.png"
                                    ' becomes "/shop/img/b.png" in an application at "/shop".
                                    group_item_Image_Url = ResolveUrl(group_item_Image_Url)
                                    Dim hmc_gt_mi_image As New Image
                                    hmc_gt_mi_image.ImageUrl = group_item_Image_Url
                                    ' Once the image is the link's child, it renders inside the
                                    ' anchor. Group links never set Text, so the image is all the
                                    ' anchor shows.
                                    groupLink.Controls.Add(hmc_gt_mi_image)
                                Else

                                    Dim hmc_gt_mi_text As New Label
                                    With hmc_gt_mi_text
                                        ' The offsets shift the text from its normal spot. For
                                        ' example, X 4 and Y -2 render as left:4px and top:-2px.
                                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                        .Style.Add(HtmlTextWriterStyle.Left, Group_item_OffSet_X.ToString & "px")
                                        .Style.Add(HtmlTextWriterStyle.Top, Group_item_OffSet_Y.ToString & "px")
                                        .Text = group_item_Value
                                        ' A True Font.Bold makes the label's span render in bold.
                                        .Font.Bold = group_item_Font_Bold
                                    End With
                                    ' The label becomes the link's child, so its offsets move the
                                    ' text inside the anchor rather than moving the anchor.
                                    groupLink.Controls.Add(hmc_gt_mi_text)
                                End If
                            Else ' if labelName is not a hyperlink
                                Dim group_Item_Label As New Label
                                With group_Item_Label
                                    ' Group item names become server control IDs, so each name
                                    ' must be a valid ID. An empty name leaves the label without
                                    ' one.
                                    .ID = group_item_Name
                                    .Text = group_item_Value
                                    .Font.Bold = group_item_Font_Bold
                                    .CssClass = group_item_CSS
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, Group_item_OffSet_X.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, Group_item_OffSet_Y.ToString & "px")
                                    ' The non-link label carries the item's colours itself,
                                    ' because there is no link to hold them. These colours are
                                    ' also added even when they are empty.
                                    .Style.Add(HtmlTextWriterStyle.Color, group_item_Font_Color)
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_item_Background_Color)
                                End With
                                ' The label goes straight into the text cell with no anchor around
                                ' it, so it gets no hover handlers.
                                groupToggleCell.Controls.Add(group_Item_Label)
                            End If
                            '-------------- Group Item Loop ends here (j)
                            j += 1

                        Loop
                    End If

                    ' The panel index advances for every top-level item, whether or not the item
                    ' produced a panel. This keeps "_hmcG<n>" equal to the item's position.
                    menuCount += 1

                Loop
                'Add any additional post render calls to your helper file in this function
                Me.module_JQuery_Helpers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This builds the design-time preview. Only menuContainer is written at the end, so the
    ''' comment literal and the group panels, which are added to Me.Controls, do not appear in the
    ''' preview.
    ''' </summary>
    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Clearing first means each preview render starts from an empty child collection, so
        ' repeated renders on the design surface do not pile up controls.
        Me.Controls.Clear()

        'Add JQuery Script's for Page Rendering
        Dim sm = Me.Page.ClientScript
        Dim csType = Me.GetType
        ' The preview registers its own include key and resource, separate from the runtime ones.
        If Not sm.IsClientScriptIncludeRegistered(csType, "menuHMC") Then
            sm.RegisterClientScriptInclude("menuHMC", sm.GetWebResourceUrl(csType, "MenuControl.hmc.js"))
        End If

        ' The preview reads the same collection and follows the same two passes as OnInit. It
        ' differs in several ways: sizes are also set as Unit properties, the item cell carries
        ' the item id, the colour scripts have other names, "~" is stripped rather than resolved,
        ' and group rows sit directly in the panel's table.
        Dim menuItems As hmc_MenuItem_CollectionEditor = Horizontal_MenuItems
        ' With no items, the preview shows the same placeholder cell as the runtime.
        Dim menuItemCount As Integer = menuItems.GetCount
        Dim groupItemCount As Integer = 0
        Dim group_items_rendered_tally As Integer = 0

        Dim label_Name As String = Nothing
        Dim label_Value As String = Nothing
        Dim buttonStyle As String = Nothing
        Dim ishyperlink_To As Boolean = Nothing
        Dim NavigateUrl As String = Nothing
        Dim URLTarget As String = Nothing
        Dim css As String = Nothing
        Dim fontBold As Boolean = Nothing
        Dim fontColor As String = Nothing
        Dim backgroundColor As String = Nothing
        Dim groupItems As Integer
        Dim offSetX As Integer = Nothing
        Dim offsetY As Integer = Nothing
        Dim showUnderline As Boolean = Nothing
        Dim itemHeight As Integer = Nothing
        Dim itemWidth As Integer = Nothing
        Dim icon_Url As String
        Dim text_Alignment As String
        Dim image_Url As String
        Dim rollOver_ImageUrl As String
        Dim rollOver_FontColor As String
        Dim rollOver_BackgroundColor As String
        Dim group_items As Group_CollectionEditor

        Dim group_PanelCss As String = Nothing
        Dim group_PanelHeight As Integer = Nothing
        Dim group_PanelWidth As Integer = Nothing
        Dim group_PanelOffSetX As Integer = Nothing
        Dim group_PanelOffSetY As Integer = Nothing
        Dim group_PanelBackgroundColor As String = Nothing
        Dim group_PanelCellSpacing As Integer = Nothing
        Dim group_PanelCellPadding As Integer = Nothing

        '--------------- Start Code ------------------

        Dim menuAlignment_String As String = Nothing
        Select Case Me.MenuAlignment
            Case _MenuAlignment.Left
                menuAlignment_String = "left"
            Case _MenuAlignment.Center
                menuAlignment_String = "center"
            Case _MenuAlignment.Right
                menuAlignment_String = "right"
            Case _MenuAlignment.NotSet
                menuAlignment_String = "center"
            Case Else
                menuAlignment_String = "center"
        End Select

        'Add a Comment into the Rendered Control
        Dim hmcComments As New LiteralControl
        hmcComments.Text = "<!-- cyneVik.menu HMC V1.4.1.3 for ASP.NET -->" & vbNewLine
        Me.Controls.Add(hmcComments)

        Dim menuContainer As New Panel
        With menuContainer
            .ID = Me.ID & "_panelHMC"
            .Visible = Me.Visible
            .Width = Width
            .Height = Height
            .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .Style.Add(HtmlTextWriterStyle.Height, Height.ToString)
            .Style.Add(HtmlTextWriterStyle.TextAlign, menuAlignment_String)
            ' "0px auto" centres the container block on the design surface.
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

        End With
        Me.Controls.Add(menuContainer)

        If MenuHeaderImageURL <> "" Then
            Dim staticMenuImage As New Table
            With staticMenuImage
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Width
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .BackColor = Me.BackColor
            End With
            menuContainer.Controls.Add(staticMenuImage)
            Dim staticMenuItemsRow As New TableRow
            staticMenuImage.Controls.Add(staticMenuItemsRow)
            Dim staticMenuImageCell As New TableCell
            staticMenuItemsRow.Controls.Add(staticMenuImageCell)
            Dim staticMenuImage_Image As New Image
            With staticMenuImage_Image
                .ImageAlign = ImageAlign.Middle
                .ImageUrl = MenuHeaderImageURL
            End With
            staticMenuImageCell.Controls.Add(staticMenuImage_Image)
        End If

        Dim menuTable As New Table
        With menuTable
            .CellPadding = 0
            .CellSpacing = 0
            .Width = Width
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .BackColor = Me.BackColor
        End With
        menuContainer.Controls.Add(menuTable)

        Dim menuRow As New TableRow
        menuTable.Controls.Add(menuRow)


        '------------- Check For Menu Items and Create Spacing Cell if no Menu Items are present

        If menuItemCount = 0 Then
            Dim emptyTable As New TableCell
            With emptyTable
                .Attributes.Add("id", "_td_Horizontal_Spacer")
                .Text = "Horizontal_MenuControl_142"
            End With
            menuRow.Controls.Add(emptyTable)
        Else
            '-------------- Menu Loop starts here ... One Loop for all Menu Item Cells ---------
            '-------------- Here we set the Header and Set the Main Menu ----------------------
            Dim menuCount As Integer = 0


            Do While menuCount <= menuItemCount - 1
                label_Name = menuItems(menuCount).Name
                label_Value = menuItems(menuCount).Value
                buttonStyle = menuItems(menuCount).ButtonStyle
                ishyperlink_To = menuItems(menuCount).MenuItem_IsHyperLink
                NavigateUrl = menuItems.Item(menuCount).MenuItem_Url
                URLTarget = menuItems.Item(menuCount).MenuItem_URL_Target
                css = menuItems(menuCount).MenuItem_Css
                fontBold = menuItems(menuCount).MenuItem_FontBold
                fontColor = menuItems(menuCount).MenuItem_FontColor
                backgroundColor = menuItems(menuCount).MenuItem_BackgroundColor
                offSetX = menuItems(menuCount).MenuItem_OffSet_X
                offsetY = menuItems(menuCount).MenuItem_OffSet_Y
                showUnderline = menuItems(menuCount).MenuItem_ShowUnderline
                itemHeight = menuItems(menuCount).MenuItem_ItemHeight
                itemWidth = menuItems(menuCount).MenuItem_ItemWidth
                icon_Url = menuItems(menuCount).MenuItem_Icon_Url
                text_Alignment = menuItems.Item(menuCount).MenuItem_Text_Alignment
                image_Url = menuItems(menuCount).MenuItem_Image_Url
                rollOver_ImageUrl = menuItems(menuCount).MenuItem_RollOver_ImageUrl
                rollOver_FontColor = menuItems(menuCount).MenuItem_RollOver_FontColor
                rollOver_BackgroundColor = menuItems(menuCount).MenuItem_RollOver_BackgroundColor
                groupItems = menuItems(menuCount).Horizontal_GroupItems.Count

                Dim new_URLtarget As String = Nothing
                Select Case URLTarget
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget.None
                        new_URLtarget = "_self"
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._blank
                        new_URLtarget = "_blank"
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._parent
                        new_URLtarget = "_parent"
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._search
                        new_URLtarget = "_search"
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._self
                        new_URLtarget = "_self"
                    Case MenuControl.hmc_MenuItems._MenuItem_URLTarget._top
                        new_URLtarget = "_top"
                    Case Else
                        new_URLtarget = "_self"
                End Select

                Dim new_TextAlignment As String = Nothing
                Select Case text_Alignment
                    Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Left
                        new_TextAlignment = "left"
                    Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Center
                        new_TextAlignment = "center"
                    Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.Right
                        new_TextAlignment = "right"
                    Case MenuControl.hmc_MenuItems._MenuItem_TextAlignment.NotSet
                        new_TextAlignment = "left"
                    Case Else
                        new_TextAlignment = "left"
                End Select

                group_items = menuItems(menuCount).Horizontal_GroupItems
                groupItemCount = group_items.GetCount

                group_PanelCss = menuItems(menuCount).Group_PanelCss
                group_PanelHeight = menuItems(menuCount).Group_PanelHeight
                group_PanelWidth = menuItems(menuCount).Group_PanelWidth
                group_PanelOffSetX = menuItems(menuCount).Group_PanelOffSetX
                group_PanelOffSetY = menuItems(menuCount).Group_PanelOffSetY
                group_PanelBackgroundColor = menuItems(menuCount).Group_PanelBackgroundColor

                Dim menuCell As New TableCell
                With menuCell
                    .CssClass = css
                    ' In the preview the cell itself carries the "<ID>_hmcI<n>" id. At runtime
                    ' only the link inside the cell gets it.
                    .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                    .Height = itemHeight
                    .Width = itemWidth
                    .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                    .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, new_TextAlignment)
                End With
                menuRow.Controls.Add(menuCell)

                Select Case buttonStyle
                    Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.TextButton
                        If ishyperlink_To = False Then
                            Dim menuLabel As New Label
                            With menuLabel
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                .Font.Underline = showUnderline
                                If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                .Text = label_Value
                            End With
                            menuCell.Controls.Add(menuLabel)
                        Else
                            Dim menuLink As New HyperLink
                            With menuLink
                                .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .Font.Underline = showUnderline
                                .Text = label_Value
                                .NavigateUrl = NavigateUrl
                                .Target = new_URLtarget
                                If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                ' The preview attaches only a mouse-over handler to TextButton
                                ' links. As at runtime, it passes the control's height as a bare
                                ' number.
                                If groupItems > 0 Then .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', " & Height.Value.ToString & ");")

                            End With
                            menuCell.Controls.Add(menuLink)
                        End If
                    Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.TextButton_RollOver
                        If ishyperlink_To = False Then
                            Dim menuLabel As New Label
                            With menuLabel
                                .CssClass = css
                                .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                .Text = label_Value
                            End With
                            menuCell.Controls.Add(menuLabel)
                        Else
                            Dim menuLink As New HyperLink
                            With menuLink
                                .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .Font.Underline = showUnderline
                                If fontColor <> "" Then .Style.Add(HtmlTextWriterStyle.Color, fontColor)
                                If backgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, backgroundColor)
                                If fontBold = True Then .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                .Text = label_Value
                                .NavigateUrl = NavigateUrl
                                .Target = new_URLtarget
                                If groupItemCount > 0 Then
                                    'Change BackgroundColor and Font Color based on RollOver_BackGroundcolor, RollOver_FontColor, rollOver_FontColor
                                    .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "'); hmcChangeColors('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & rollOver_FontColor & "', '" & rollOver_BackgroundColor & "');")
                                Else
                                    ' The preview's colour handlers call hmcChangeColors and
                                    ' hmcRestoreColors, names that differ from the runtime's
                                    ' hmc_ChangeColors_JQuery and hmc_RestoreColors_Jquery.
                                    .Attributes.Add("onmouseover", "hmcChangeColors('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & rollOver_FontColor & "', '" & rollOver_BackgroundColor & "');")
                                    .Attributes.Add("onmouseout", "hmcRestoreColors('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & fontColor & "', '" & backgroundColor & "');")
                                End If

                            End With

                            menuCell.Controls.Add(menuLink)
                        End If
                    Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.ImageButton
                        If ishyperlink_To = False Then
                            Dim menuImage As New Image
                            With menuImage
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .ImageAlign = ImageAlign.Middle
                                .ImageUrl = image_Url
                            End With
                            menuCell.Controls.Add(menuImage)
                        Else
                            Dim menuLink As New HyperLink
                            With menuLink
                                .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .Text = label_Value
                                .NavigateUrl = NavigateUrl
                                .Target = new_URLtarget
                                .ImageUrl = image_Url
                                If groupItemCount > 0 Then
                                    ' Image links in the preview get only the show handler, with
                                    ' the item height quoted, and no mouse-out handler.
                                    .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "');")
                                End If
                            End With
                            menuCell.Controls.Add(menuLink)
                        End If
                    Case MenuControl.hmc_MenuItems._MenuItem_ButtonType.RollOver_ImageButton
                        If ishyperlink_To = False Then
                            Dim rollOver As New Image
                            With rollOver
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .ImageAlign = ImageAlign.Middle
                                .ImageUrl = image_Url
                            End With
                            menuCell.Controls.Add(rollOver)
                        Else
                            Dim menuLink As New HyperLink
                            With menuLink
                                .Attributes.Add("id", Me.ID & "_hmcI" & menuCount.ToString)
                                .CssClass = css
                                .Height = itemHeight
                                .Width = itemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, itemHeight.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Width, itemWidth.ToString & "px")
                                .Text = label_Value
                                .NavigateUrl = NavigateUrl
                                .Target = new_URLtarget
                                If groupItemCount > 0 Then
                                    .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', '" & itemHeight & "');")
                                End If
                            End With
                            menuCell.Controls.Add(menuLink)

                            ' This preview rollover image has no alt text, unlike the runtime
                            ' rollover image.
                            Dim menuRollOverImage = New Image
                            With menuRollOverImage
                                .Attributes.Add("id", Me.ID & "_hmcROI" & menuCount.ToString)
                                .ImageUrl = image_Url
                                .ImageAlign = ImageAlign.Middle
                                If rollOver_ImageUrl <> "" Then
                                    ' The preview strips "~" and uses the same "_hmcROI<n>" id
                                    ' as the runtime rollover image.
                                    .Attributes.Add("onmouseover", "hmcSwapImage('" & Me.ID & "_hmcROI" & menuCount.ToString & "', '" & rollOver_ImageUrl.Replace("~", "") & "');")
                                End If
                                If image_Url <> "" Then
                                    ' Replace drops every "~" in the string, so "~/img/a.png"
                                    ' becomes "/img/a.png" whatever the application path is.
                                    .Attributes.Add("onmouseout", "hmcRestoreImage('" & Me.ID & "_hmcROI" & menuCount.ToString & "', '" & image_Url.Replace("~", "") & "');")
                                End If
                            End With
                            menuLink.Controls.Add(menuRollOverImage)
                        End If
                End Select
                menuCount += 1
            Loop

            '-------------------- Set the Group Panels ------------------------
            Dim group_item_Name As String = Nothing
            Dim group_item_Value As String = Nothing
            Dim group_item_Is_Hyperlink As Boolean = Nothing
            Dim group_item_NavigateUrl As String = Nothing
            Dim group_item_URLTarget As String = Nothing
            Dim group_item_CSS As String = Nothing
            Dim group_item_Font_Bold As Boolean = Nothing
            Dim group_item_Font_Color As String = Nothing
            Dim group_item_Background_Color As String
            Dim Group_item_OffSet_X As Integer = Nothing
            Dim Group_item_OffSet_Y As Integer = Nothing
            Dim group_item_Show_Underline As Boolean = Nothing
            Dim group_item_Item_Height As Integer = Nothing
            Dim group_item_Item_Width As Integer = Nothing
            Dim group_item_Icon_Url As String
            Dim group_item_Text_Alignment As String
            Dim group_item_Image_Url As String
            Dim group_item_RollOver_ImageUrl As String
            Dim group_item_RollOver_BackgroundColor As String
            Dim group_item_RollOver_FontColor As String

            Dim group_Panel_OffSetX As Integer = Nothing
            Dim group_Panel_OffSetY As Integer = Nothing
            Dim j As Integer = Nothing

            menuCount = 0
            Do While menuCount <= menuItemCount - 1

                group_items = menuItems(menuCount).Horizontal_GroupItems
                groupItemCount = group_items.GetCount

                group_PanelCss = menuItems(menuCount).Group_PanelCss
                group_PanelHeight = menuItems(menuCount).Group_PanelHeight
                group_PanelWidth = menuItems(menuCount).Group_PanelWidth
                group_PanelOffSetX = menuItems(menuCount).Group_PanelOffSetX
                group_PanelOffSetY = menuItems(menuCount).Group_PanelOffSetY
                group_PanelBackgroundColor = menuItems(menuCount).Group_PanelBackgroundColor
                group_PanelCellSpacing = menuItems(menuCount).Group_PanelCellSpacing
                group_PanelCellPadding = menuItems(menuCount).Group_PanelCellPadding

                ' As at runtime, items without group entries get no panel.
                If groupItemCount > 0 Then

                    Dim groupPanel As New Panel
                    With groupPanel
                        ' In the preview, Group_PanelCss is set on the panel itself. At runtime
                        ' the panel has the fixed class "_groupPanel" and the item's class goes on
                        ' the inner table. Both paths give the panel the same "<ID>_hmcG<n>" id.
                        .CssClass = group_PanelCss
                        .Height = group_item_Item_Height
                        .Width = group_item_Item_Width
                        .Attributes.Add("id", Me.ID & "_hmcG" & menuCount.ToString)
                        .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                        .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                        .Style.Add(HtmlTextWriterStyle.Display, "none")
                        .Style.Add(HtmlTextWriterStyle.PaddingBottom, "7px")
                        ' In the preview, the panel itself also calls the show script on hover,
                        ' passing the control's height as a number.
                        .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcI" & menuCount.ToString & "', '" & Me.ID & "_hmcG" & menuCount.ToString & "', " & Height.Value.ToString & ")")
                    End With
                    Me.Controls.Add(groupPanel)

                    Dim groupTable As New Table()
                    With groupTable
                        .Width = group_PanelWidth
                        .Height = group_PanelHeight

                        ' Preview panels always get a 1px gray border, whatever BorderColor holds.
                        .BorderColor = System.Drawing.Color.Gray
                        .BorderStyle = BorderStyle.Solid
                        .BorderWidth = 1
                        .CellPadding = group_PanelCellPadding
                        .CellSpacing = group_PanelCellSpacing
                        If group_PanelBackgroundColor <> "" Then .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_PanelBackgroundColor)
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, "0px")
                        .Style.Add(HtmlTextWriterStyle.Top, "0px")
                    End With
                    groupPanel.Controls.Add(groupTable)


                    '----------Within Each Group, there exist's a collectionedItem that contains all Group Items Loop starts here 
                    ' setup points for group Item Loop

                    j = 0
                    Do While j <= groupItemCount - 1

                        group_item_Name = group_items(j).Name
                        group_item_Value = group_items(j).Value
                        group_item_Is_Hyperlink = group_items(j).Group_IsHyperLink
                        group_item_NavigateUrl = group_items(j).Group_Url
                        group_item_URLTarget = group_items(j).Group_URL_Target
                        group_item_CSS = group_items(j).Group_Css
                        group_item_Font_Bold = group_items(j).Group_FontBold
                        group_item_Font_Color = group_items(j).Group_FontColor
                        group_item_Background_Color = group_items(j).Group_BackgroundColor
                        Group_item_OffSet_X = group_items(j).Group_OffSet_X
                        Group_item_OffSet_Y = group_items(j).Group_OffSet_Y
                        group_item_Show_Underline = group_items(j).Group_ShowUnderline
                        group_item_Item_Height = group_items(j).Group_ItemHeight
                        group_item_Item_Width = group_items(j).Group_ItemWidth
                        group_item_Icon_Url = group_items(j).Group_Icon_Url
                        group_item_Text_Alignment = group_items(j).Group_Text_Alignment
                        group_item_Image_Url = group_items(j).Group_Image_Url
                        group_item_RollOver_ImageUrl = group_items(j).Group_RollOver_ImageUrl
                        group_item_RollOver_BackgroundColor = group_items(j).Group_RollOver_BackgroundColor
                        group_item_RollOver_FontColor = group_items(j).Group_RollOver_FontColor

                        '------------------- Set new values for TextAlignment and URLTarget -----------------

                        Dim group_item_new_TextAlign As String = Nothing
                        Select Case group_item_Text_Alignment
                            Case GroupMenuItems._Group_TextAlignment.Left
                                group_item_new_TextAlign = "left"
                            Case GroupMenuItems._Group_TextAlignment.Center
                                group_item_new_TextAlign = "center"
                            Case GroupMenuItems._Group_TextAlignment.Right
                                group_item_new_TextAlign = "right"
                            Case GroupMenuItems._Group_TextAlignment.NotSet
                                group_item_new_TextAlign = "center"
                            Case Else
                                group_item_new_TextAlign = "center"
                        End Select

                        Dim groupItem_URLTarget As String = Nothing
                        Select Case group_item_URLTarget
                            Case GroupMenuItems._Group_URLTarget.None
                                groupItem_URLTarget = "_self"
                            Case GroupMenuItems._Group_URLTarget._blank
                                groupItem_URLTarget = "_blank"
                            Case GroupMenuItems._Group_URLTarget._parent
                                groupItem_URLTarget = "_parent"
                            Case GroupMenuItems._Group_URLTarget._search
                                groupItem_URLTarget = "_search"
                            Case GroupMenuItems._Group_URLTarget._self
                                groupItem_URLTarget = "_self"
                            Case GroupMenuItems._Group_URLTarget._top
                                groupItem_URLTarget = "_top"
                            Case Else
                                groupItem_URLTarget = "_self"
                        End Select

                        Dim groupToggle As New TableRow
                        ' In the preview each group item's row is added straight to the panel's
                        ' table, with no wrapping cell or inner table as in the runtime layout.
                        groupTable.Controls.Add(groupToggle)

                        Dim groupToggleCell As New TableCell
                        With groupToggleCell
                            .Text = group_item_Value
                            .CssClass = group_item_CSS
                            .Height = group_item_Item_Height
                            .Width = group_item_Item_Width
                            .Style.Add(HtmlTextWriterStyle.Width, group_item_Item_Width.ToString & "px")
                            .Style.Add(HtmlTextWriterStyle.Height, group_item_Item_Height.ToString & "px")
                            .Style.Add("nowrap", "nowrap")
                            .VerticalAlign = VerticalAlign.Middle
                            .Style.Add(HtmlTextWriterStyle.ZIndex, ZIndex)
                            .Style.Add(HtmlTextWriterStyle.TextAlign, group_item_new_TextAlign)
                        End With
                        groupToggle.Controls.Add(groupToggleCell)

                        '--------------- Set If labelname equals Hyperlink
                        If group_item_Is_Hyperlink = True Then

                            Dim groupLink As New HyperLink
                            With groupLink
                                .Attributes.Add("id", Me.ID & "_hmcG" & menuCount.ToString & "MI" & j.ToString)
                                .CssClass = group_item_CSS
                                .NavigateUrl = group_item_NavigateUrl
                                .Target = groupItem_URLTarget
                                .Font.Underline = showUnderline
                                .Height = group_item_Item_Height
                                .Width = group_item_Item_Width
                                .Style.Add(HtmlTextWriterStyle.Color, group_item_Font_Color)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_item_Background_Color)
                                .Attributes.Add("onmouseover", "hmc_Show_GroupPanel_JQuery('" & Me.ID & "_hmcG" & menuCount.ToString & "MI" & j.ToString & "', '" & group_item_RollOver_FontColor & "', '" & group_item_RollOver_BackgroundColor & "')")

                            End With
                            groupToggleCell.Controls.Add(groupLink)


                            '-------------- Begin setup for ImageAlignment Slot that should match height of img

                            Dim groupToggleImageCell As New TableCell
                            With groupToggleImageCell
                                .Width = 16
                                .Height = group_item_Item_Height
                                .Style.Add(HtmlTextWriterStyle.Width, "16px")
                                .Style.Add(HtmlTextWriterStyle.Height, group_item_Item_Height.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                                .VerticalAlign = VerticalAlign.Middle
                                .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                                .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            End With
                            groupToggle.Controls.Add(groupToggleImageCell)

                            ' As at runtime, an icon is added only when the icon URL is neither
                            ' Nothing nor empty.
                            If group_item_Icon_Url <> Nothing Then

                                Dim hmc_gt_icon_image As New Image
                                With hmc_gt_icon_image
                                    .ImageUrl = group_item_Icon_Url
                                    .ImageAlign = ImageAlign.Middle
                                End With
                                groupToggleImageCell.Controls.Add(hmc_gt_icon_image)

                            End If

                            ' ------------------ Continue setup for Cell to contain Button Image.

                            If group_item_Image_Url IsNot Nothing Then
                                ' Replace removes every "~" in the string, so "~/img/b.png"
                                ' becomes "/img/b.png", and a tilde elsewhere in the path is
                                ' removed as well.
                                group_item_Image_Url = group_item_Image_Url.Replace("~", "")
                                Dim hmc_gt_mi_image As New Image
                                hmc_gt_mi_image.ImageUrl = group_item_Image_Url
                                groupLink.Controls.Add(hmc_gt_mi_image)
                            Else

                                Dim hmc_gt_mi_text As New Label
                                With hmc_gt_mi_text
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, Group_item_OffSet_X.ToString & "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, Group_item_OffSet_Y.ToString & "px")
                                    .Text = group_item_Value
                                    .Font.Bold = group_item_Font_Bold
                                End With
                                groupLink.Controls.Add(hmc_gt_mi_text)
                            End If
                        Else ' if labelName is not a hyperlink

                            Dim group_Item_Label As New Label
                            With group_Item_Label
                                ' As at runtime, the item's Name becomes the label's server ID in
                                ' the preview.
                                .ID = group_item_Name
                                .Text = group_item_Value
                                .Font.Bold = group_item_Font_Bold
                                .CssClass = group_item_CSS
                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, Group_item_OffSet_X.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Top, Group_item_OffSet_Y.ToString & "px")
                                .Style.Add(HtmlTextWriterStyle.Color, group_item_Font_Color)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, group_item_Background_Color)
                            End With
                            groupToggleCell.Controls.Add(group_Item_Label)

                        End If

                        '-------------- Group Item Loop ends here (j)
                        j += 1
                    Loop
                End If

                menuCount += 1
            Loop
        End If

        ' The container's Visible copies the control's Visible, and RenderControl writes nothing
        ' for an invisible control, so a hidden menu gives an empty preview.
        menuContainer.RenderControl(writer)
    End Sub

    ''' <summary>
    ''' This adds a hidden panel of text boxes that hold client-side menu state. They are hidden
    ''' with display:none rather than Visible=False, because an invisible server control is not
    ''' rendered at all and the script could not reach it.
    ''' </summary>
    Private Sub module_JQuery_Helpers()
        ' This runs only from OnInit, and only when at least one item exists, so an empty or
        ' disabled menu has no state boxes. It is called after both passes, so the hidden panel is
        ' the last child and renders after every drop-down.
        Dim hmc_panel_JQuery As New Panel
        With hmc_panel_JQuery
            ' This goes through ID, so inside a naming container the element's client id gains the
            ' container's prefix.
            .ID = Me.ID & "_panel_HMC_JQuery"
            .Style.Add(HtmlTextWriterStyle.Display, "none")
        End With
        Me.Controls.Add(hmc_panel_JQuery)

        Dim txt_menuItem_Select As New TextBox
        With txt_menuItem_Select
            ' The box IDs are built from the control's ID. With ID "Menu1" and the control placed
            ' directly on the page, this box's client id is "Menu1_txt_menuItem_Select". Two menus
            ' on one page get separate boxes because their IDs differ.
            .ID = Me.ID & "_txt_menuItem_Select"
            .Style.Add(HtmlTextWriterStyle.Display, "none")
            ' These are starting values. The boxes are ordinary inputs, so whatever the script
            ' writes into them is posted back with the form.
            .Text = "null"
        End With
        ' Each box is created during Init with the same ID on every request, so it exists before
        ' post data is processed. On a postback that builds the menu again, its Text therefore
        ' holds whatever the browser last submitted for it.
        hmc_panel_JQuery.Controls.Add(txt_menuItem_Select)

        Dim txt_groupItem_Select As New TextBox
        With txt_groupItem_Select
            .ID = Me.ID & "_txt_groupItem_Select"
            .Style.Add(HtmlTextWriterStyle.Display, "none")
            ' The group selection box starts as "null", the same text as the item selection box.
            .Text = "null"
        End With
        hmc_panel_JQuery.Controls.Add(txt_groupItem_Select)

        Dim txt_groupItem_Display As New TextBox
        With txt_groupItem_Display
            .ID = Me.ID & "_txt_groupItem_Display"
            .Style.Add(HtmlTextWriterStyle.Display, "none")
            ' The display box starts as "none".
            .Text = "none"
        End With
        hmc_panel_JQuery.Controls.Add(txt_groupItem_Display)

        Dim txt_groupItem_Mouse As New TextBox
        With txt_groupItem_Mouse
            .ID = Me.ID & "_txt_groupItem_Mouse"
            .Style.Add(HtmlTextWriterStyle.Display, "none")
            ' The mouse box starts as "stx". Server code reading any of the four boxes sees these
            ' starting values until the client script writes new ones.
            .Text = "stx"
        End With
        hmc_panel_JQuery.Controls.Add(txt_groupItem_Mouse)


    End Sub

End Class
