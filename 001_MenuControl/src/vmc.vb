Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Builds a vertical navigation menu as a tree of ASP.NET child controls and writes that tree out
''' itself. Inner markup is parsed into the Vertical_MenuItems collection rather than into child
''' controls, because ParseChildren is True with that property name. At run time OnInit builds the
''' full tree, including hidden fly-out group panels and the client script include. Render then
''' writes only the children. On the design surface, Render calls RenderDesignMode instead, which
''' builds a simpler preview with no group panels.
''' </summary>
<ToolboxData("<{0}:vmc runat=server></{0}:vmc>"), _
DefaultProperty("Text"), _
ParseChildren(True, "Vertical_MenuItems")> _
Public Class vmc
    Inherits System.Web.UI.WebControls.WebControl
    'Add each of the sub controls needed
    Public table As Table

#Region "Change Constants for Enumberators"

    'Constants to define menu values
    Public Enum _MenuAlignment
        ''' <summary>
        ''' Left is 0, which is also the value MenuAlignment returns when nothing has been stored,
        ''' so an unset control is aligned left.
        ''' </summary>
        Left = 0
        Center = 1
        Right = 2
        ''' <summary>
        ''' NotSet is turned into "center" by both render paths, the same result as any value that
        ''' matches none of the cases.
        ''' </summary>
        NotSet = 3
    End Enum

#End Region

#Region "Change Web Control Default Properties"

    ''' <summary>
    ''' DefaultValue only informs the property grid. While nothing is stored, the getter returns an
    ''' empty string, and OnInit copies that value straight into the container's z-index style.
    ''' Design mode ignores this property and always writes "999".
    ''' </summary>
    <DefaultValue("999"), Bindable(True), Category("Appearance"), Localizable(True), _
    Description("Adjust the layer level the menu sits on"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Property [ZIndex]() As String
        Get
            ' CStr of a missing ViewState entry gives Nothing, and the test below turns it into
            ' String.Empty, so callers never receive Nothing.
            Dim s As String = CStr(ViewState("ZIndex"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ' The value is kept in ViewState, so a value set from markup or code survives
            ' postbacks as part of this control's view state.
            ViewState("ZIndex") = Value
        End Set
    End Property

    ''' <summary>
    ''' When this is non-empty, both render paths insert a header row holding this image above the
    ''' menu items. The URL is used exactly as stored, without ResolveUrl.
    ''' </summary>
    <DefaultValue(""), Bindable(True), Category("Appearance"), Localizable(True), _
    Browsable(True), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("Select the Path to your Menu Header Image File, that is displayed on top of the Menu Navigation Control. If left blank, no image will appear"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Property [MenuHeaderImageURL]() As String
        Get
            ' Same null-to-empty pattern as ZIndex: an unset header URL reads as String.Empty,
            ' which the render paths treat as "no header image".
            Dim s As String = CStr(ViewState("MenuHeaderImageURL"))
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
    ''' The alignment is stored as the enum itself. OnInit turns it into a CSS text-align value for
    ''' the outer table, and design mode also applies it to the container panel.
    ''' </summary>
    <DefaultValue(""), Bindable(True), Category("Appearance"), Localizable(True), _
    Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Property [MenuAlignment]() As _MenuAlignment
        Get
            ' CType of a missing (Nothing) ViewState entry to an enum yields 0, so an unset
            ' control reports Left.
            Return CType(ViewState("MenuAlignment"), _MenuAlignment)
        End Get
        Set(ByVal Value As _MenuAlignment)
            ViewState("MenuAlignment") = CType(Value, _MenuAlignment)
        End Set
    End Property

#End Region

#Region "Add New Properties to Web Control"

    ''' <summary>
    ''' When non-empty, OnInit adds a stylesheet link element for this URL to the page head. This is
    ''' the only way this control adds page-level CSS.
    ''' </summary>
    <DefaultValue(""), Category("Appearance"), Localizable(True), _
    Bindable(True), Browsable(True), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("Select the path to a Seperate CSS StyleSheet file, that your MenuItems will inherit. This StyleSheet will be loaded at run time, and automatically added to your WebForm Header tag"), _
     RefreshProperties(RefreshProperties.Repaint)> _
    Property CssStyleSheet_Url() As String
        Get
            ' An unset stylesheet URL reads as String.Empty, which makes OnInit skip creating the
            ' link element.
            Dim s As String = CStr(ViewState("CssStyleSheet_Url"))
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

    ''' <summary>
    ''' Background image for the inner items table, drawn at the bottom without repeating. OnInit
    ''' resolves "~" through ResolveUrl, while design mode only strips the "~" character.
    ''' </summary>
    <DefaultValue(""), Category("Appearance"), Localizable(True), _
     Bindable(True), Browsable(True), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("Select the path to a Background Image file, that your Menu Container will inherit."), _
     RefreshProperties(RefreshProperties.Repaint)> _
     Property BackgroundImage_Url() As String
        Get
            ' The empty string returned here is the String.Empty instance, which the render paths'
            ' reference tests (IsNot String.Empty) depend on to detect "unset".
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


#End Region


#Region "Add Property Collections"

    ''' <summary>
    ''' The menu items are persisted as nested inner markup. The property is read-only, so the page
    ''' parser adds items to the existing collection instead of replacing it.
    ''' </summary>
    <Bindable(True), Category("Menu Programming"), _
    Description("Enter and program your menu items here, to be displayed by the menu control"), _
    RefreshProperties(RefreshProperties.Repaint), _
    PersistenceMode(PersistenceMode.InnerProperty), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    ReadOnly Property [Vertical_MenuItems]() As MenuItem_CollectionEditor
        Get
            ' Returns the same collection instance on every read. Both render paths read its count
            ' once and then index items from 0.
            Return _MenuItems
        End Get
    End Property

    ''' <summary>
    ''' Created with each vmc instance, so every menu on a page owns a separate item list.
    ''' </summary>
    Dim _MenuItems As New MenuItem_CollectionEditor


#End Region

#Region "Render Control"

    ''' <summary>
    ''' At run time this calls RenderContents, which writes the child controls but not the control's
    ''' own outer tag. The outermost element is therefore the panel built in OnInit, and the
    ''' control's own style settings reach the page only where OnInit copied them onto children.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Context is Nothing on the design surface, which sends rendering to RenderDesignMode.
        ' When the request context is present, the children built in OnInit are written instead.
        If Not Me.Context Is Nothing Then
            'Render Runtime
            MyBase.RenderContents(writer)
        Else
            'Render Design Mode
            RenderDesignMode(writer)
        End If

    End Sub
   
#End Region

#Region "Render Protected OnInit"

    ''' <summary>
    ''' Builds the run-time control tree once per request. The children appear in this order: a
    ''' literal HTML comment, the main panel, then one hidden group panel per item that has group
    ''' entries. The main panel holds a table with an optional header row and an item row. That item
    ''' row holds an inner table with one row per menu item.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ' Starts from an empty child list so nothing created earlier for this instance is rendered
        ' a second time alongside the new tree.
        Controls.Clear()

        ' When the control is disabled no children are created at all, so Render then writes
        ' nothing for this menu.
        If Me.Enabled = True Then

            ' Maps the alignment enum to a CSS text-align word for the outer table. For example,
            ' Right gives "right", while NotSet or any unknown value gives "center".
            Dim strTmenuAlignment As String = Nothing
            Select Case Me.MenuAlignment
                Case _MenuAlignment.Left
                    strTmenuAlignment = "left"
                Case _MenuAlignment.Center
                    strTmenuAlignment = "center"
                Case _MenuAlignment.Right
                    strTmenuAlignment = "right"
                Case _MenuAlignment.NotSet
                    strTmenuAlignment = "center"
                Case Else
                    strTmenuAlignment = "center"
            End Select


            ' Get style sheet from main menu
            If Me.CssStyleSheet_Url <> "" Then
                ' The link is built with type, rel and href, with href taken verbatim from
                ' CssStyleSheet_Url.
                Dim oCSS As New HtmlControls.HtmlLink()
                oCSS.Attributes.Add("type", "text/css")
                oCSS.Attributes.Add("rel", "stylesheet")
                oCSS.Attributes.Add("href", Me.CssStyleSheet_Url)
                ' Page.Header is only available when the page's head element is marked
                ' runat=server. Without one it is Nothing and this line throws.
                Me.Page.Header.Controls.Add(oCSS)
            End If

            ' The include is keyed on this control's type and points at the WebResource URL for
            ' the embedded script. That script must define the vmcShowGroupPanel,
            ' vmcHideGroupPanel, vmcChangeColors and vmcRestoreColors functions named in the mouse
            ' attributes below.
            Dim csm As ClientScriptManager = Page.ClientScript
            Dim cst As Type = Me.GetType()

            If Not csm.IsClientScriptIncludeRegistered(cst, "vmc") Then
                ' GetWebResourceUrl produces a WebResource handler URL for the resource named
                ' "MenuControl.vmc.js" in this control's assembly, so that resource name must
                ' match the embedded file exactly.
                csm.RegisterClientScriptInclude("vmc", csm.GetWebResourceUrl(cst, "MenuControl.vmc.js"))
            End If

            ' Define the Menu Items Enumerator 
            Dim _menuItemList As MenuItem_CollectionEditor = Vertical_MenuItems
            ' The item count is read once. This variable is then reused as the loop variable of
            ' both item loops, which only works because a For loop evaluates its upper bound
            ' before the first pass.
            Dim nMainMenuItemEnumerator As Integer = _menuItemList.GetCount()
            ' This first holds the current item's group-entry count, then doubles as the inner
            ' loop variable when group panels are generated.
            Dim nGroupMenuItemEnumerator As Integer = 0

            ' Working copies of the current item's settings, all reassigned at the top of each
            ' loop pass, so one item's values never carry over into the next.
            Dim strMenuItem_Name As String = Nothing
            Dim strMenuItem_Value As String = Nothing
            Dim bolMenuItem_IsHyperLink As Boolean = False
            Dim strMenuItem_Url As String = Nothing
            Dim strMenuItem_URL_Target As String = Nothing
            Dim strMenuItem_Css As String = Nothing
            Dim bolMenuItem_FontBold As Boolean = False
            Dim strMenuItem_FontColor As String = Nothing
            Dim strMenuItem_BackgroundColor As String = Nothing
            Dim nMenuItem_OffSet_X As Integer = 0
            Dim nMenuItem_OffSet_Y As Integer = 0
            Dim bolMenuItem_ShowUnderline As Boolean = False
            Dim nMenuItem_ItemHeight As Integer = 0
            Dim nMenuItem_ItemWidth As Integer = 0
            Dim strMenuItem_Icon_Url As String = Nothing
            Dim strMenuItem_Text_Alignment As String = Nothing
            Dim strMenuItem_Image_Url As String = Nothing
            Dim strMenuItem_RollOver_ImageUrl As String = Nothing
            Dim strMenuItem_RollOver_FontColor As String = Nothing
            Dim strMenuItem_RollOver_BackgroundColor As String = Nothing

            ' Group panel settings of the current menu item. They are read in the first loop for
            ' the panel icon and the mouse handler offsets, and read again in the second loop to
            ' build the panel.
            Dim nGroup_PanelWidth As Integer = 0
            Dim nGroup_PanelHeight As Integer = 0
            Dim nGroup_PanelOffSetX As Integer = 0
            Dim nGroup_PanelOffSetY As Integer = 0
            Dim strGroup_PanelBackgroundColor As String = Nothing
            Dim strGroup_PanelIcon As String = Nothing
            Dim nGroup_PanelCellPadding As Integer = 0
            Dim nGroup_PanelCellSpacing As Integer = 0

            ' The literal becomes the first child, so its HTML comment is written before all menu
            ' markup.
            Dim _LiteralControlText As New LiteralControl

            ' The literal text is written into the page verbatim, so anything placed in it must
            ' itself be valid HTML comment content.
            _LiteralControlText.Text = "<!-- cyneVik.menu V1.4.0.0 for ASP.NET -->" & vbNewLine
            Me.Controls.Add(_LiteralControlText)

            ' Create a Tagwriter to define HTML elements - Main menu container
            Dim writer As New Panel()
            ' The container ID is the control ID plus "_panelVMC", for example "menu1_panelVMC".
            ' Because of relative positioning with margin "0px auto", the panel centres itself
            ' when it has a width.
            With writer
                .ID = Me.ID & "_panelVMC"
                .Visible = Me.Visible
                .Width = Me.Width
                ' The value comes straight from the ZIndex property, which is an empty string
                ' until one is set.
                .Style.Add(HtmlTextWriterStyle.ZIndex, Me.ZIndex)
                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                ' The container always centres its contents. The MenuAlignment setting is applied
                ' to the table below instead.
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

            End With
            Me.Controls.Add(writer)


            ' The outer table copies border, background colour, CSS class and tooltip from the vmc
            ' itself. Render skips the control's own tag, so this is how those WebControl settings
            ' reach the page.
            Dim _Table As New Table
            With _Table
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Me.Width
                .Style.Add(HtmlTextWriterStyle.TextAlign, strTmenuAlignment.ToString())
                .BorderWidth = Me.BorderWidth
                .BorderColor = Me.BorderColor
                .BorderStyle = Me.BorderStyle
                .BackColor = Me.BackColor
                .CssClass = Me.CssClass
                .ToolTip = Me.ToolTip
            End With
            writer.Controls.Add(_Table)

            ' String comparison with "" also treats Nothing as empty, so an unset header URL skips
            ' the header row.
            If Me.MenuHeaderImageURL <> "" Then
                'Add the header image above the containing table 
                Dim _headerTableRow As New TableRow()
                _Table.Controls.Add(_headerTableRow)

                Dim _ImageHeaderTableCell As New TableCell
                ' The header cell spans two columns.
                _ImageHeaderTableCell.ColumnSpan = 2
                _headerTableRow.Controls.Add(_ImageHeaderTableCell)

                Dim _HeaderImage As New Image()
                With _HeaderImage
                    .ImageUrl = Me.MenuHeaderImageURL
                    .ImageAlign = ImageAlign.Middle
                End With

                _ImageHeaderTableCell.Controls.Add(_HeaderImage)
            End If

            ' Create a container for the Menu items
            Dim _MenuItemTableRow As New TableRow
            ' The single row whose only cell hosts the inner table of menu items.
            _Table.Controls.Add(_MenuItemTableRow)

            ' ---------------------------
            ' Add The Menu Control Cell 
            ' ---------------------------

            Dim _MenuItemTableCell As New TableCell()
            ' The cell takes the full menu width both as a property and as an inline width style,
            ' and aligns its content to the top.
            With _MenuItemTableCell
                .Width = Me.Width
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .VerticalAlign = VerticalAlign.Top
            End With
            _MenuItemTableRow.Controls.Add(_MenuItemTableCell)

            ' Add the menu background width to the menu container
            Dim _BackgrounderTable As New Table()
            ' The inner table takes the control's height and a width 5 pixels under the menu
            ' width. For example, Width 180 gives 175, while a width of 5 or less, including an
            ' unset width (Value 0), leaves the table width unset.
            With _BackgrounderTable
                .Height = Me.Height
                If Me.Width.Value > 5 Then .Width = CInt(Me.Width.Value - 5)
                .CellPadding = 0
                .CellSpacing = 0

                ' This is a reference test against String.Empty, which works because the getter
                ' returns that exact instance when nothing is stored.
                If Me.BackgroundImage_Url IsNot String.Empty Then

                    ' Resolve "~" in the URL
                    Me.BackgroundImage_Url = ResolveUrl(Me.BackgroundImage_Url)
                    .Style.Add(HtmlTextWriterStyle.BackgroundImage, Me.BackgroundImage_Url)
                    ' The background is drawn once, pinned to the bottom of the inner table.
                    .Style.Add("background-repeat", "no-repeat")
                    .Style.Add("background-position", "bottom")

                End If

            End With
            _MenuItemTableCell.Controls.Add(_BackgrounderTable)

            ' The bound is the item count stored in the same variable. For 3 items the passes use
            ' 0, 1 and 2, and after the loop ends the variable holds 3 again, which the group
            ' panel loop below relies on.
            For nMainMenuItemEnumerator = 0 To nMainMenuItemEnumerator - 1

                ' Each setting is fetched through the collection's indexer with the current
                ' position, one property at a time.
                strMenuItem_Name = _menuItemList(nMainMenuItemEnumerator).Name
                strMenuItem_Value = _menuItemList(nMainMenuItemEnumerator).Value
                bolMenuItem_IsHyperLink = _menuItemList(nMainMenuItemEnumerator).MenuItem_IsHyperLink
                strMenuItem_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Url
                strMenuItem_URL_Target = _menuItemList(nMainMenuItemEnumerator).MenuItem_URL_Target
                strMenuItem_Css = _menuItemList(nMainMenuItemEnumerator).MenuItem_Css
                bolMenuItem_FontBold = _menuItemList(nMainMenuItemEnumerator).MenuItem_FontBold
                strMenuItem_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_FontColor
                strMenuItem_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_BackgroundColor
                nMenuItem_OffSet_X = _menuItemList(nMainMenuItemEnumerator).MenuItem_OffSet_X
                nMenuItem_OffSet_Y = _menuItemList(nMainMenuItemEnumerator).MenuItem_OffSet_Y
                bolMenuItem_ShowUnderline = _menuItemList(nMainMenuItemEnumerator).MenuItem_ShowUnderline
                nMenuItem_ItemHeight = _menuItemList(nMainMenuItemEnumerator).MenuItem_ItemHeight
                nMenuItem_ItemWidth = _menuItemList(nMainMenuItemEnumerator).MenuItem_ItemWidth
                strMenuItem_Icon_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Icon_Url
                strMenuItem_Text_Alignment = _menuItemList(nMainMenuItemEnumerator).MenuItem_Text_Alignment
                strMenuItem_Image_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Image_Url
                strMenuItem_RollOver_ImageUrl = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_ImageUrl
                strMenuItem_RollOver_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_FontColor
                strMenuItem_RollOver_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_BackgroundColor

                ' Convert the Enumerator ( Int32 ) to the correct Column Position value
                Dim strTmenuItemTargetValue As String = Nothing
                ' The stored target is compared against the URL target enum members. None, _self
                ' and any unmatched value all produce "_self".
                Select Case strMenuItem_URL_Target
                    Case MenuItems._MenuItem_URLTarget.None
                        strTmenuItemTargetValue = "_self"
                    Case MenuItems._MenuItem_URLTarget._blank
                        strTmenuItemTargetValue = "_blank"
                    Case MenuItems._MenuItem_URLTarget._parent
                        strTmenuItemTargetValue = "_parent"
                    Case MenuItems._MenuItem_URLTarget._search
                        strTmenuItemTargetValue = "_search"
                    Case MenuItems._MenuItem_URLTarget._self
                        strTmenuItemTargetValue = "_self"
                    Case MenuItems._MenuItem_URLTarget._top
                        strTmenuItemTargetValue = "_top"
                    Case Else
                        strTmenuItemTargetValue = "_self"
                End Select


                ' Convert the Enumerator ( Int32 ) to the correct Column Position value
                Dim strTextHorizontalAlignment As String = Nothing
                ' Same mapping for text alignment. NotSet and any unmatched value fall back to
                ' "left".
                Select Case strMenuItem_Text_Alignment
                    Case MenuItems._MenuItem_TextAlignment.Left
                        strTextHorizontalAlignment = "left"
                    Case MenuItems._MenuItem_TextAlignment.Center
                        strTextHorizontalAlignment = "center"
                    Case MenuItems._MenuItem_TextAlignment.Right
                        strTextHorizontalAlignment = "right"
                    Case MenuItems._MenuItem_TextAlignment.NotSet
                        strTextHorizontalAlignment = "left"
                    Case Else
                        strTextHorizontalAlignment = "left"
                End Select


                'If the item width is set larger than the width, set it to the size of the menu
                If nMenuItem_ItemWidth >= Width.Value Then
                    nMenuItem_ItemWidth = CInt(Math.Max(Width.Value - 2, 0))
                End If


                ' Add the main menu item table rows & cells to the parent menu table
                Dim _MenuItemTableRow2 As New TableRow
                ' Each menu item gets its own row in the inner table. The row holds the item cell
                ' and an indicator cell to its right.
                _BackgrounderTable.Controls.Add(_MenuItemTableRow2)

                ' This cell holds the item's link or label. Its Height and Width properties come
                ' from the item, while its inline height and width styles use the whole control's
                ' Height and Width.
                Dim _MenuItemTableCell_SubMenuCheck As New TableCell()
                With _MenuItemTableCell_SubMenuCheck
                    .VerticalAlign = VerticalAlign.Middle
                    .Height = nMenuItem_ItemHeight
                    .Width = nMenuItem_ItemWidth
                    .Style.Add(HtmlTextWriterStyle.Height, Me.Height.ToString())
                    .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                    .CssClass = strMenuItem_Css
                    ' The item's X and Y offsets become left and top padding, so positive offsets
                    ' push the text right and down inside the cell.
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, nMenuItem_OffSet_X.ToString() + "px")
                    .Style.Add(HtmlTextWriterStyle.PaddingTop, nMenuItem_OffSet_Y.ToString() + "px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, strTextHorizontalAlignment.ToString())
                    ' Add the item background image
                    If strMenuItem_Image_Url <> "" Then
                        strMenuItem_Image_Url = ResolveUrl(strMenuItem_Image_Url)
                        .Style.Add(HtmlTextWriterStyle.BackgroundImage, strMenuItem_Image_Url)
                    End If

                    'Define this Group Panel defaults
                    Dim _group As Group_CollectionEditor = _menuItemList(nMainMenuItemEnumerator).GroupItems
                    nGroupMenuItemEnumerator = _group.GetCount()
                    nGroup_PanelHeight = _menuItemList(nMainMenuItemEnumerator).Group_PanelHeight
                    nGroup_PanelWidth = _menuItemList(nMainMenuItemEnumerator).Group_PanelWidth
                    nGroup_PanelOffSetX = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetX
                    nGroup_PanelOffSetY = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetY
                    strGroup_PanelBackgroundColor = _menuItemList(nMainMenuItemEnumerator).Group_PanelBackgroundColor
                    strGroup_PanelIcon = _menuItemList(nMainMenuItemEnumerator).Group_PanelIcon
                    nGroup_PanelCellPadding = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellPadding
                    nGroup_PanelCellSpacing = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellSpacing

                End With
                _MenuItemTableRow2.Controls.Add(_MenuItemTableCell_SubMenuCheck)


                ' Only hyperlink items get a DOM id and mouse handlers. Label items get neither.
                If bolMenuItem_IsHyperLink = True Then
                    'If True, then make the Menuitem a hyperlink

                    ' Add the Menu Item Hyperlink text value
                    ' ---------------------------
                    ' Add The Menu Item Hyperlink Cell 
                    ' ---------------------------

                    Dim _MenuItemTableHyperLink As New HyperLink()
                    With _MenuItemTableHyperLink
                        ' The id is written as a plain attribute rather than through the ID
                        ' property, so the browser sees exactly the string the script calls
                        ' receive. For example, ID "menu1" with item 2 gives "menu1_vmc1I2".
                        .Attributes.Add("id", Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString())
                        .Text = strMenuItem_Value
                        .NavigateUrl = strMenuItem_Url
                        ' The target is the CSS value worked out above. For example, a None target
                        ' renders as "_self".
                        .Target = strTmenuItemTargetValue
                        .Font.Bold = bolMenuItem_FontBold
                        .Font.Underline = bolMenuItem_ShowUnderline
                        .Height = nMenuItem_ItemHeight
                        .Width = nMenuItem_ItemWidth
                        .CssClass = strMenuItem_Css
                        ' The normal colours are written inline. The same values are passed to the
                        ' restore calls on mouseout, so the script can put them back after a
                        ' rollover.
                        .Style.Add(HtmlTextWriterStyle.Color, strMenuItem_FontColor)
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, strMenuItem_BackgroundColor)
                        .Style.Add(HtmlTextWriterStyle.Visibility, "visible")

                        ' Items with group entries get handlers that show and hide the matching
                        ' group panel. Both handlers address the panel by the id built as ID plus
                        ' "_vmc1G" plus the item index, which the panel loop below gives to each
                        ' panel.
                        If nGroupMenuItemEnumerator > 0 Then
                            ' Mouseover first shows the panel, then switches colours. The show
                            ' call receives the item id, the panel id, the rollover colours, the
                            ' item width as a quoted string, and the panel X and Y offsets as bare
                            ' numbers. For example, offsets 10 and -5 become "..., '178', 10,
                            ' -5)".
                            .Attributes.Add("onmouseover", "vmcShowGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "', '" & nMenuItem_ItemWidth & "', " & nGroup_PanelOffSetX & ", " & nGroup_PanelOffSetY & "); vmcChangeColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "');")
                            ' Mouseout hides the panel, then restores the normal colours taken
                            ' from this item's own settings.
                            .Attributes.Add("onmouseout", "vmcHideGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "'); vmcRestoreColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "');")
                        Else
                            ' Items without group entries only swap colours on hover and restore
                            ' them on mouseout.
                            .Attributes.Add("onmouseover", "vmcChangeColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "')")
                            .Attributes.Add("onmouseout", "vmcRestoreColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "')")
                        End If


                    End With
                    _MenuItemTableCell_SubMenuCheck.Controls.Add(_MenuItemTableHyperLink)

                    ' Add half page a cell for the submenu indicator 
                    Dim _TableCell_MenuItemSubMenuIndicator As New TableCell
                    With _TableCell_MenuItemSubMenuIndicator
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                        .Width = 12
                    End With
                    _MenuItemTableRow2.Controls.Add(_TableCell_MenuItemSubMenuIndicator)

                    ' Add the Menu Item Sub Indicator Icon image ( If applicable ) 
                    If strMenuItem_Icon_Url <> Nothing Then
                        ' Create the Image Control
                        Dim imgSubMenuIndicatorIcon As New Image
                        With imgSubMenuIndicatorIcon
                            .ImageUrl = strMenuItem_Icon_Url
                            .ImageAlign = ImageAlign.Middle
                            ' The icon reuses the item's X and Y offsets as left and top styles,
                            ' plus 5px of right padding.
                            .Style.Add(HtmlTextWriterStyle.Left, nMenuItem_OffSet_X.ToString() & "px")
                            .Style.Add(HtmlTextWriterStyle.Top, nMenuItem_OffSet_Y.ToString() & "px")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                        End With
                        _TableCell_MenuItemSubMenuIndicator.Controls.Add(imgSubMenuIndicatorIcon)
                    End If

                    ' Add the Group Panel Splitter image
                    If strGroup_PanelIcon <> "" Then

                        Dim _GroupPanelSplitter As New Image()
                        With _GroupPanelSplitter
                            .ImageAlign = ImageAlign.Middle
                            .Style.Add(HtmlTextWriterStyle.Top, nMenuItem_OffSet_Y.ToString() & "px")
                            .ImageUrl = strGroup_PanelIcon
                        End With
                        _TableCell_MenuItemSubMenuIndicator.Controls.Add(_GroupPanelSplitter)

                        ' redefine the original menutableitem cells width to account for the submenu indicator
                        _MenuItemTableCell_SubMenuCheck.Width = Math.Max(nMenuItem_ItemWidth - 16, 0)
                    End If

                Else
                    'Else, make the Menuitem a non-hyperlink label

                    ' Add the Label text value
                    ' ---------------------------
                    ' Add Ther Label cell
                    ' ---------------------------

                    Dim _MenuItemTableLabel As New Label()
                    With _MenuItemTableLabel
                        .CssClass = strMenuItem_Css
                        .Font.Bold = bolMenuItem_FontBold
                        .Height = nMenuItem_ItemHeight
                        .Width = nMenuItem_ItemWidth
                        .Text = strMenuItem_Value
                    End With
                    _MenuItemTableCell_SubMenuCheck.Controls.Add(_MenuItemTableLabel)

                    'Add the submenu Indicator cell
                    Dim _TableCell_SubMenuIndicator As New TableCell
                    With _TableCell_SubMenuIndicator
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Width = 16
                        .Text = "&nbsp;"
                    End With
                    _MenuItemTableRow2.Controls.Add(_TableCell_SubMenuIndicator)
                End If ' close If statement - determine if part is a label or a hyperlink
            Next nMainMenuItemEnumerator


            ' Generate the Menu Group Panels ------------------------------------------------

            Dim strGroupItem_Name As String = Nothing
            Dim strGroupItem_Value As String = Nothing
            Dim bolGroupItem_IsHyperLink As Boolean = False
            Dim strGroupItem_Url As String = Nothing
            Dim strGroupItem_URL_Target As String = Nothing
            Dim strGroupItem_Css As String = Nothing
            Dim bolGroupItem_FontBold As Boolean = False
            Dim strGroupItem_FontColor As String = Nothing
            Dim strGroupItem_BackgroundColor As String = Nothing
            Dim nGroupItem_OffSet_X As Integer = 0
            Dim nGroupItem_OffSet_Y As Integer = 0
            Dim bolGroupItem_ShowUnderline As Boolean = False
            Dim nGroupItem_ItemHeight As Integer = 0
            Dim nGroupItem_ItemWidth As Integer = 0
            Dim strGroupItem_Icon_Url As String = Nothing
            Dim strGroupItem_Text_Alignment As String = Nothing
            Dim strGroupItem_Image_Url As String = Nothing
            Dim strGroupItem_RollOver_ImageUrl As String = Nothing
            Dim strGroupItem_RollOver_FontColor As String = Nothing
            Dim strGroupItem_RollOver_BackgroundColor As String = Nothing

            ' The loop restarts from 0 using the variable's value after the first loop, which is
            ' again the item count. For example, 3 items gives passes 0 to 2 once more.
            For nMainMenuItemEnumerator = 0 To nMainMenuItemEnumerator - 1

                'Define this Group Panel defaults
                Dim _group As Group_CollectionEditor = _menuItemList(nMainMenuItemEnumerator).GroupItems
                nGroupMenuItemEnumerator = _group.GetCount()

                ' Only the width, normal colours and rollover colours are reloaded. These go into
                ' the panel's own mouse handlers, so they must match what the item's handlers
                ' pass.
                nMenuItem_ItemWidth = _menuItemList(nMainMenuItemEnumerator).MenuItem_ItemWidth
                strMenuItem_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_FontColor
                strMenuItem_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_BackgroundColor
                strMenuItem_RollOver_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_FontColor
                strMenuItem_RollOver_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_BackgroundColor

                nGroup_PanelHeight = _menuItemList(nMainMenuItemEnumerator).Group_PanelHeight
                nGroup_PanelWidth = _menuItemList(nMainMenuItemEnumerator).Group_PanelWidth
                nGroup_PanelOffSetX = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetX
                nGroup_PanelOffSetY = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetY
                strGroup_PanelBackgroundColor = _menuItemList(nMainMenuItemEnumerator).Group_PanelBackgroundColor
                nGroup_PanelCellSpacing = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellSpacing
                nGroup_PanelCellPadding = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellPadding
                ' Check to see if the item has a sub item group, and  
                ' create the label and hyper link for every menuitem
                ' If .. then it exists.
                If nGroupMenuItemEnumerator > 0 Then

                    ' Add create the group panel container
                    Dim _BackgroundGroupPanel As New Panel()
                    ' The panel id matches the one passed to vmcShowGroupPanel, for example
                    ' "menu1_vmc1G2". It is absolutely positioned, hidden, and stacked at z-index
                    ' 1000. It is appended to the vmc's own children after the main panel rather
                    ' than inside the item's row, so its on-screen placement is left to the client
                    ' script, which receives the item width and offsets.
                    With _BackgroundGroupPanel
                        .Height = nGroup_PanelHeight
                        .Width = nGroup_PanelWidth
                        .Attributes.Add("id", Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString())
                        .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                        .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                        .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")

                        ' The panel repeats the same show and colour calls as its menu item, so
                        ' moving the pointer from the item onto the panel triggers the same show
                        ' call and rollover colours.
                        .Attributes.Add("onmouseover", "vmcShowGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "', '" & nMenuItem_ItemWidth & "', " & nGroup_PanelOffSetX & ", " & nGroup_PanelOffSetY & "); vmcChangeColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "');")
                        ' Leaving the panel runs the same hide and restore pair as leaving the
                        ' item.
                        .Attributes.Add("onmouseout", "vmcHideGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "'); vmcRestoreColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "');")

                    End With
                    Me.Controls.Add(_BackgroundGroupPanel)

                    ' Add the group panel container table
                    Dim _BackgroundGroupPanelTable As New Table()
                    ' The table inside the panel takes the panel's width and height, a fixed
                    ' 1-pixel solid gray border, and the group's background colour. It is
                    ' positioned relative at 0,0 within the panel.
                    With _BackgroundGroupPanelTable
                        .Width = nGroup_PanelWidth
                        .Height = nGroup_PanelHeight
                        .BorderColor = Drawing.Color.Gray
                        .BorderStyle = BorderStyle.Solid
                        .BorderWidth = 1
                        ' Cell spacing and padding come from the parent menu item's group
                        ' settings, not from the individual entries.
                        .CellSpacing = nGroup_PanelCellSpacing
                        .CellPadding = nGroup_PanelCellPadding
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, strGroup_PanelBackgroundColor)
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, "0px")
                        .Style.Add(HtmlTextWriterStyle.Top, "0px")

                    End With
                    _BackgroundGroupPanel.Controls.Add(_BackgroundGroupPanelTable)

                    ' Generate the Group Panel Items ------------------------------------------
                    For nGroupMenuItemEnumerator = 0 To nGroupMenuItemEnumerator - 1

                        ' Get the sub group part 
                        strGroupItem_Name = _group(nGroupMenuItemEnumerator).Name
                        strGroupItem_Value = _group(nGroupMenuItemEnumerator).Value
                        bolGroupItem_IsHyperLink = _group(nGroupMenuItemEnumerator).Group_IsHyperLink
                        strGroupItem_Url = _group(nGroupMenuItemEnumerator).Group_Url
                        strGroupItem_URL_Target = _group(nGroupMenuItemEnumerator).Group_URL_Target
                        strGroupItem_Css = _group(nGroupMenuItemEnumerator).Group_Css
                        bolGroupItem_FontBold = _group(nGroupMenuItemEnumerator).Group_FontBold
                        strGroupItem_FontColor = _group(nGroupMenuItemEnumerator).Group_FontColor
                        strGroupItem_BackgroundColor = _group(nGroupMenuItemEnumerator).Group_BackgroundColor
                        nGroupItem_OffSet_X = _group(nGroupMenuItemEnumerator).Group_OffSet_X
                        nGroupItem_OffSet_Y = _group(nGroupMenuItemEnumerator).Group_OffSet_Y
                        bolGroupItem_ShowUnderline = _group(nGroupMenuItemEnumerator).Group_ShowUnderline
                        nGroupItem_ItemHeight = _group(nGroupMenuItemEnumerator).Group_ItemHeight
                        nGroupItem_ItemWidth = _group(nGroupMenuItemEnumerator).Group_ItemWidth
                        strGroupItem_Icon_Url = _group(nGroupMenuItemEnumerator).Group_Icon_Url
                        strGroupItem_Text_Alignment = _group(nGroupMenuItemEnumerator).Group_Text_Alignment
                        strGroupItem_Image_Url = _group(nGroupMenuItemEnumerator).Group_Image_Url
                        strGroupItem_RollOver_ImageUrl = _group(nGroupMenuItemEnumerator).Group_RollOver_ImageUrl
                        strGroupItem_RollOver_FontColor = _group(nGroupMenuItemEnumerator).Group_RollOver_FontColor
                        strGroupItem_RollOver_BackgroundColor = _group(nGroupMenuItemEnumerator).Group_RollOver_BackgroundColor

                        ' Reloads the parent item's panel size and offsets on each pass. The
                        ' values are the same as those read before the panel was built.
                        nGroup_PanelHeight = _menuItemList(nMainMenuItemEnumerator).Group_PanelHeight
                        nGroup_PanelWidth = _menuItemList(nMainMenuItemEnumerator).Group_PanelWidth
                        nGroup_PanelOffSetX = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetX
                        nGroup_PanelOffSetY = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetY


                        ' Convert the Enumerator ( Int32 ) to the correct Column Position value
                        Select Case strGroupItem_URL_Target
                            Case GroupMenuItems._Group_URLTarget.None
                                strGroupItem_URL_Target = "_self"
                            Case GroupMenuItems._Group_URLTarget._blank
                                strGroupItem_URL_Target = "_blank"
                            Case GroupMenuItems._Group_URLTarget._parent
                                strGroupItem_URL_Target = "_parent"
                            Case GroupMenuItems._Group_URLTarget._search
                                strGroupItem_URL_Target = "_search"
                            Case GroupMenuItems._Group_URLTarget._self
                                strGroupItem_URL_Target = "_self"
                            Case GroupMenuItems._Group_URLTarget._top
                                strGroupItem_URL_Target = "_top"
                            Case Else
                                strGroupItem_URL_Target = "_self"
                        End Select

                        ' Convert the Enumerator ( Int32 ) to the correct Column Position value
                        Select Case strGroupItem_Text_Alignment
                            Case GroupMenuItems._Group_TextAlignment.Left
                                strGroupItem_Text_Alignment = "left"
                            Case GroupMenuItems._Group_TextAlignment.Center
                                strGroupItem_Text_Alignment = "center"
                            Case GroupMenuItems._Group_TextAlignment.Right
                                strGroupItem_Text_Alignment = "right"
                            Case GroupMenuItems._Group_TextAlignment.NotSet
                                strGroupItem_Text_Alignment = "left"
                            Case Else
                                strGroupItem_Text_Alignment = "left"
                        End Select

                        ' Add the new table row
                        Dim _BackgroundPanelTableRow As New TableRow
                        _BackgroundGroupPanelTable.Controls.Add(_BackgroundPanelTableRow)

                        ' Add the new table cell
                        Dim _BackgroundGroupPanelTableCell As New TableCell()
                        ' The cell gets the entry text, CSS class and size. It is also
                        ' top-aligned, kept on one line, and stacked at z-index 1000.
                        With _BackgroundGroupPanelTableCell
                            .Text = strGroupItem_Value
                            .CssClass = strGroupItem_Css
                            .Height = nGroupItem_ItemHeight
                            .Width = nGroupItem_ItemWidth
                            .Style.Add("white-space", "nowrap") '  - forces no wrap for ie and FF
                            .VerticalAlign = VerticalAlign.Top
                            .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, strGroupItem_Text_Alignment)

                        End With
                        _BackgroundPanelTableRow.Controls.Add(_BackgroundGroupPanelTableCell)

                        ' Linked entries get a DOM id and colour rollover handlers. Unlinked
                        ' entries become a styled label with a server ID.
                        If bolGroupItem_IsHyperLink = True Then
                            ' Make the sub item a hyperlink

                            ' Add the label hyperlink
                            Dim _GroupItemHyperLink As New HyperLink()
                            With _GroupItemHyperLink
                                ' Entry ids combine the control ID, the item index and the entry
                                ' index. For example, item 2, entry 0 of "menu1" gives
                                ' "menu1_vmcG2MI0".
                                .Attributes.Add("id", Me.ID & "_vmcG" & nMainMenuItemEnumerator.ToString() & "MI" & nGroupMenuItemEnumerator.ToString())
                                .CssClass = strGroupItem_Css
                                .NavigateUrl = strGroupItem_Url
                                ' The target here is the CSS value the Select Case above wrote
                                ' into this variable.
                                .Target = strGroupItem_URL_Target
                                .Font.Underline = bolGroupItem_ShowUnderline
                                .Height = nGroupItem_ItemHeight
                                .Width = nGroupItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Color, strGroupItem_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, strGroupItem_BackgroundColor)

                                ' Group entries only swap colours on hover, using their own
                                ' rollover and normal colours. The panel's own handlers keep it
                                ' open.
                                .Attributes.Add("onmouseover", "vmcChangeColors('" & Me.ID & "_vmcG" & nMainMenuItemEnumerator.ToString() & "MI" & nGroupMenuItemEnumerator.ToString() & "', '" + strGroupItem_RollOver_FontColor + "', '" + strGroupItem_RollOver_BackgroundColor + "')")
                                .Attributes.Add("onmouseout", "vmcRestoreColors('" & Me.ID & "_vmcG" & nMainMenuItemEnumerator.ToString() & "MI" & nGroupMenuItemEnumerator.ToString() & "', '" + strGroupItem_FontColor + "', '" + strGroupItem_BackgroundColor + "')")

                            End With

                            ' Add the sub item label hyperlink to the container
                            _BackgroundGroupPanelTableCell.Controls.Add(_GroupItemHyperLink)

                            ' Add the Menu Item Sub Item Icon image ( If applicable ) 
                            If strGroupItem_Icon_Url <> Nothing Then
                                ' Create the Image Control
                                Dim imgSubMenuItemIcon As New Image
                                ' The icon sits inside the link and is shifted by the entry's
                                ' offsets through relative positioning, with 5px of right padding.
                                With imgSubMenuItemIcon
                                    .ImageUrl = strGroupItem_Icon_Url
                                    .ImageAlign = ImageAlign.Middle
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, nGroupItem_OffSet_X.ToString() & "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, nGroupItem_OffSet_Y.ToString() & "px")
                                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                                End With
                                ' Add the icon image to the container
                                _GroupItemHyperLink.Controls.Add(imgSubMenuItemIcon)
                            End If


                            ' Add the Menu Item Sub Item Icon image ( If applicable ) 
                            If strGroupItem_Image_Url IsNot Nothing Then

                                ' Resolve "~" in the URL
                                strGroupItem_Image_Url = ResolveUrl(strGroupItem_Image_Url)

                                ' Create the Image Control
                                Dim imgGroupItemImage As New Image
                                With imgGroupItemImage
                                    .ImageUrl = strGroupItem_Image_Url
                                    ' The alternate text is the same fixed string for every entry
                                    ' image.
                                    .AlternateText = "image button"
                                End With
                                ' Add the icon image to the container
                                _GroupItemHyperLink.Controls.Add(imgGroupItemImage)

                            Else

                                ' Add the sub item label caption
                                Dim _GroupItemLabelCaption As New Label()
                                With _GroupItemLabelCaption
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, nGroupItem_OffSet_X.ToString() & "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, nGroupItem_OffSet_Y.ToString() & "px")
                                    .Text = strGroupItem_Value
                                    .Font.Bold = bolGroupItem_FontBold
                                End With

                                ' Add the sub item label caption to the containter
                                _GroupItemHyperLink.Controls.Add(_GroupItemLabelCaption)

                            End If


                        Else
                            'Else, make the Menuitem a non-hyperlink label

                            ' Wrap the label in a table and add to the menutablecell
                            Dim _GroupItemLabelCell As New Label()
                            With _GroupItemLabelCell
                                .ID = strGroupItem_Name
                                .Text = strGroupItem_Value
                                .Font.Bold = bolGroupItem_FontBold
                                .CssClass = strGroupItem_Css
                                ' The label is moved by the entry's offsets through relative
                                ' positioning and takes the entry's normal colours inline, with no
                                ' rollover handlers.
                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, nGroupItem_OffSet_X.ToString() & "px")
                                .Style.Add(HtmlTextWriterStyle.Top, nGroupItem_OffSet_Y.ToString() & "px")
                                .Style.Add(HtmlTextWriterStyle.Color, strGroupItem_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, strGroupItem_BackgroundColor)
                            End With
                            ' Add the sub item caption label to the sub item panel cell
                            _BackgroundGroupPanelTableCell.Controls.Add(_GroupItemLabelCell)

                        End If ' end if label is a hyperlink

                    Next nGroupMenuItemEnumerator

                End If ' if group.Item "ID" has sub items, then enumerator - 1 > 0 

            Next nMainMenuItemEnumerator


        End If
    End Sub

    ''' <summary>
    ''' Builds a preview tree for the design surface and writes only its main panel. It adds no
    ''' stylesheet link, script include or group panels. Hyperlinks get no target, "~" is stripped
    ''' from image paths rather than resolved, and labels get IDs and offsets.
    ''' </summary>
    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' Clears earlier children so each designer repaint starts from an empty tree.
        Controls.Clear()

        'Define this menu width
        Dim strTmenuAlignment As String = Nothing
        ' Same alignment mapping as OnInit: NotSet and unknown values give "center".
        Select Case Me.MenuAlignment
            Case _MenuAlignment.Left
                strTmenuAlignment = "left"
            Case _MenuAlignment.Center
                strTmenuAlignment = "center"
            Case _MenuAlignment.Right
                strTmenuAlignment = "right"
            Case _MenuAlignment.NotSet
                strTmenuAlignment = "center"
            Case Else
                strTmenuAlignment = "center"
        End Select

        ' Define the Menu Items Enumerator 
        Dim _menuItemList As MenuItem_CollectionEditor = Vertical_MenuItems
        Dim nMainMenuItemEnumerator As Integer = _menuItemList.GetCount()
        Dim nGroupMenuItemEnumerator As Integer = 0

        Dim strMenuItem_Name As String = Nothing
        Dim strMenuItem_Value As String = Nothing
        Dim bolMenuItem_IsHyperLink As Boolean = False
        Dim strMenuItem_Url As String = Nothing
        Dim strMenuItem_URL_Target As String = Nothing
        Dim strMenuItem_Css As String = Nothing
        Dim bolMenuItem_FontBold As Boolean = False
        Dim strMenuItem_FontColor As String = Nothing
        Dim strMenuItem_BackgroundColor As String = Nothing
        Dim nMenuItem_OffSet_X As Integer = 0
        Dim nMenuItem_OffSet_Y As Integer = 0
        Dim bolMenuItem_ShowUnderline As Boolean = False
        Dim nMenuItem_ItemHeight As Integer = 0
        Dim nMenuItem_ItemWidth As Integer = 0
        Dim strMenuItem_Icon_Url As String = Nothing
        Dim strMenuItem_Text_Alignment As String = Nothing
        Dim strMenuItem_Image_Url As String = Nothing
        Dim strMenuItem_RollOver_ImageUrl As String = Nothing
        Dim strMenuItem_RollOver_FontColor As String = Nothing
        Dim strMenuItem_RollOver_BackgroundColor As String = Nothing

        Dim nGroup_PanelWidth As Integer = 0
        Dim nGroup_PanelHeight As Integer = 0
        Dim nGroup_PanelOffSetX As Integer = 0
        Dim nGroup_PanelOffSetY As Integer = 0
        Dim strGroup_PanelBackgroundColor As String = Nothing
        Dim strGroup_PanelIcon As String = Nothing
        Dim nGroup_PanelCellPadding As Integer = 0
        Dim nGroup_PanelCellSpacing As Integer = 0

        ' Create a Tagwriter to add HTML elements 
        Dim _LiteralControlText As New LiteralControl
        ' The literal is added to Controls, but only the main panel is rendered at the end, so
        ' this comment never reaches the designer output.
        _LiteralControlText.Text = "<!-- cyneVik Vertical Menu Navigation Control V1.4.01 for ASP.NET -->" & vbNewLine
        Controls.Add(_LiteralControlText)

        ' Create a Tagwriter to define HTML elements - Main menu container
        Dim _panelLeftNavigation As New Panel()
        With _panelLeftNavigation
            .ID = Me.ID & "_panelVMC"
            .Visible = Me.Visible
            .Width = Me.Width
            ' Design mode uses a fixed stacking level instead of the ZIndex property.
            .Style.Add(HtmlTextWriterStyle.ZIndex, "999")
            .Style.Add(HtmlTextWriterStyle.Position, "relative")
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
            ' Unlike the run-time path, the container panel itself also uses the chosen alignment.
            .Style.Add(HtmlTextWriterStyle.TextAlign, strTmenuAlignment.ToString())
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")

        End With
        Me.Controls.Add(_panelLeftNavigation)

        'Add the main container table to the main leftpanel
        Dim _containerTable As New Table()
        ' The container table copies the control's border, colours, class and tooltip, as in
        ' OnInit.
        With _containerTable
            .CellPadding = 0
            .CellSpacing = 0
            .Width = Me.Width
            .Style.Add(HtmlTextWriterStyle.TextAlign, strTmenuAlignment.ToString())
            .BorderWidth = Me.BorderWidth
            .BorderColor = Me.BorderColor
            .BorderStyle = Me.BorderStyle
            .BackColor = Me.BackColor
            .CssClass = Me.CssClass
            .ToolTip = Me.ToolTip
        End With
        _panelLeftNavigation.Controls.Add(_containerTable)

        ' A reference test against the String.Empty instance the getter returns when unset, so an
        ' unset header URL skips the header row.
        If Me.MenuHeaderImageURL IsNot String.Empty Then
            'Add the header image above the containing table 

            Dim _headerTableRow As New TableRow()
            _containerTable.Controls.Add(_headerTableRow)

            Dim _ImageHeaderTableCell As New TableCell
            _ImageHeaderTableCell.ColumnSpan = 2
            _headerTableRow.Controls.Add(_ImageHeaderTableCell)

            Dim _HeaderImage As New Image()
            With _HeaderImage
                .ImageUrl = Me.MenuHeaderImageURL
                .ImageAlign = ImageAlign.Middle
            End With

            _ImageHeaderTableCell.Controls.Add(_HeaderImage)
        End If

        ' Create a container for the Menu items
        Dim _MenuItemTableRow As New TableRow
        _containerTable.Controls.Add(_MenuItemTableRow)

        ' ---------------------------
        ' Add The Menu Control Cell 
        ' ---------------------------

        Dim _menuItemTableCell As New TableCell()
        With _menuItemTableCell
            .Width = Me.Width
            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
            .VerticalAlign = VerticalAlign.Top
        End With
        _MenuItemTableRow.Controls.Add(_menuItemTableCell)

        ' ---------------------------
        ' Add The Widthcontainer Table
        ' ---------------------------

        Dim widthContainerTable As New Table
        With widthContainerTable
            .Height = Me.Height
            ' Same sizing as at run time: the items table is 5 units narrower than a menu wider
            ' than 5, for example 180 gives 175.
            If Me.Width.Value > 5 Then .Width = CInt(Me.Width.Value - 5)
            .CellPadding = 0
            .CellSpacing = 0

            ' A reference test against the String.Empty instance, so an unset background URL adds
            ' no background styles.
            If Me.BackgroundImage_Url IsNot String.Empty Then

                ' Strip "~" from the URL
                Me.BackgroundImage_Url = Me.BackgroundImage_Url.Replace("~", "")
                ' The stripped path is also written back into the ViewState-backed property, so
                ' "~/img/bg.gif" becomes "/img/bg.gif" and later reads return that form.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, Me.BackgroundImage_Url)
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "bottom")
            End If
        End With

        _menuItemTableCell.Controls.Add(widthContainerTable)

        ' The bound is the item count held in the same variable, so for 3 items this previews
        ' items 0 to 2.
        For nMainMenuItemEnumerator = 0 To nMainMenuItemEnumerator - 1

            strMenuItem_Name = _menuItemList(nMainMenuItemEnumerator).Name
            strMenuItem_Value = _menuItemList(nMainMenuItemEnumerator).Value
            bolMenuItem_IsHyperLink = _menuItemList(nMainMenuItemEnumerator).MenuItem_IsHyperLink
            strMenuItem_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Url
            strMenuItem_URL_Target = _menuItemList(nMainMenuItemEnumerator).MenuItem_URL_Target
            strMenuItem_Css = _menuItemList(nMainMenuItemEnumerator).MenuItem_Css
            bolMenuItem_FontBold = _menuItemList(nMainMenuItemEnumerator).MenuItem_FontBold
            strMenuItem_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_FontColor
            strMenuItem_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_BackgroundColor
            nMenuItem_OffSet_X = _menuItemList(nMainMenuItemEnumerator).MenuItem_OffSet_X
            nMenuItem_OffSet_Y = _menuItemList(nMainMenuItemEnumerator).MenuItem_OffSet_Y
            bolMenuItem_ShowUnderline = _menuItemList(nMainMenuItemEnumerator).MenuItem_ShowUnderline
            nMenuItem_ItemHeight = _menuItemList(nMainMenuItemEnumerator).MenuItem_ItemHeight
            nMenuItem_ItemWidth = _menuItemList(nMainMenuItemEnumerator).MenuItem_ItemWidth
            strMenuItem_Icon_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Icon_Url
            strMenuItem_Text_Alignment = _menuItemList(nMainMenuItemEnumerator).MenuItem_Text_Alignment
            strMenuItem_Image_Url = _menuItemList(nMainMenuItemEnumerator).MenuItem_Image_Url
            strMenuItem_RollOver_ImageUrl = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_ImageUrl
            strMenuItem_RollOver_FontColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_FontColor
            strMenuItem_RollOver_BackgroundColor = _menuItemList(nMainMenuItemEnumerator).MenuItem_RollOver_BackgroundColor


            ' Convert the Enumerator ( Int32 ) to the correct Column Position value
            Dim strTmenuItemTargetValue As String = Nothing
            ' Computed exactly as at run time, though design mode never assigns the result to the
            ' hyperlink's Target.
            Select Case strMenuItem_URL_Target
                Case MenuItems._MenuItem_URLTarget.None
                    strTmenuItemTargetValue = "_self"
                Case MenuItems._MenuItem_URLTarget._blank
                    strTmenuItemTargetValue = "_blank"
                Case MenuItems._MenuItem_URLTarget._parent
                    strTmenuItemTargetValue = "_parent"
                Case MenuItems._MenuItem_URLTarget._search
                    strTmenuItemTargetValue = "_search"
                Case MenuItems._MenuItem_URLTarget._self
                    strTmenuItemTargetValue = "_self"
                Case MenuItems._MenuItem_URLTarget._top
                    strTmenuItemTargetValue = "_top"
                Case Else
                    strTmenuItemTargetValue = "_self"
            End Select


            ' Convert the Enumerator ( Int32 ) to the correct Column Position value
            Dim strMenutextHorizontalAlignment As String = Nothing
            ' Text alignment mapping as at run time. NotSet and unknown values give "left".
            Select Case strMenuItem_Text_Alignment
                Case MenuItems._MenuItem_TextAlignment.Left
                    strMenutextHorizontalAlignment = "left"
                Case MenuItems._MenuItem_TextAlignment.Center
                    strMenutextHorizontalAlignment = "center"
                Case MenuItems._MenuItem_TextAlignment.Right
                    strMenutextHorizontalAlignment = "right"
                Case MenuItems._MenuItem_TextAlignment.NotSet
                    strMenutextHorizontalAlignment = "left"
                Case Else
                    strMenutextHorizontalAlignment = "left"
            End Select

            'If the item width is set larger than the width, set it to the size of the menu
            If nMenuItem_ItemWidth >= Width.Value Then
                nMenuItem_ItemWidth = CInt(Math.Max(Width.Value - 2, 0))
            End If


            ' Add the main menu item table rows & cells to the parent menu table
            Dim _MenuItemTableRow2 As New TableRow
            ' Each previewed item gets a row in the width container table, with an item cell and
            ' an indicator cell.
            widthContainerTable.Controls.Add(_MenuItemTableRow2)

            Dim _MenuItemTableCell_SubMenuCheck As New TableCell()
            With _MenuItemTableCell_SubMenuCheck
                .VerticalAlign = VerticalAlign.Middle
                .Height = nMenuItem_ItemHeight
                .Width = nMenuItem_ItemWidth
                .Style.Add(HtmlTextWriterStyle.Height, Me.Height.ToString())
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString())
                .CssClass = strMenuItem_Css
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, nMenuItem_OffSet_X.ToString() + "px")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, nMenuItem_OffSet_Y.ToString() + "px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, strMenutextHorizontalAlignment.ToString())
                ' Add the item background image
                If strMenuItem_Image_Url <> Nothing Then
                    strMenuItem_Image_Url = strMenuItem_Image_Url.Replace("~", "")
                    .Style.Add(HtmlTextWriterStyle.BackgroundImage, strMenuItem_Image_Url)
                End If

                'Define this Group Panel defaults
                Dim _group As Group_CollectionEditor = _menuItemList(nMainMenuItemEnumerator).GroupItems
                ' The group count only decides which mouse handler strings the preview link
                ' carries. No group panels are built in design mode.
                nGroupMenuItemEnumerator = _group.GetCount()
                nGroup_PanelHeight = _menuItemList(nMainMenuItemEnumerator).Group_PanelHeight
                nGroup_PanelWidth = _menuItemList(nMainMenuItemEnumerator).Group_PanelWidth
                nGroup_PanelOffSetX = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetX
                nGroup_PanelOffSetY = _menuItemList(nMainMenuItemEnumerator).Group_PanelOffSetY
                strGroup_PanelBackgroundColor = _menuItemList(nMainMenuItemEnumerator).Group_PanelBackgroundColor
                strGroup_PanelIcon = _menuItemList(nMainMenuItemEnumerator).Group_PanelIcon
                nGroup_PanelCellPadding = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellPadding
                nGroup_PanelCellSpacing = _menuItemList(nMainMenuItemEnumerator).Group_PanelCellSpacing

            End With
            _MenuItemTableRow2.Controls.Add(_MenuItemTableCell_SubMenuCheck)


            If bolMenuItem_IsHyperLink = True Then
                'If True, then make the Menuitem a hyperlink

                ' Add the Menu Item Hyperlink text value
                ' ---------------------------
                ' Add The Menu Item Hyperlink Cell 
                ' ---------------------------

                Dim _MenuItemTableHyperLink As New HyperLink()
                ' The preview link mirrors the run-time link, with the same id pattern and colours
                ' but no Target.
                With _MenuItemTableHyperLink
                    .Attributes.Add("id", Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString())
                    .Text = strMenuItem_Value
                    .NavigateUrl = strMenuItem_Url
                    .Font.Bold = bolMenuItem_FontBold
                    .Font.Underline = bolMenuItem_ShowUnderline
                    .Height = nMenuItem_ItemHeight
                    .Width = nMenuItem_ItemWidth
                    .CssClass = strMenuItem_Css
                    .Style.Add(HtmlTextWriterStyle.Color, strMenuItem_FontColor)
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, strMenuItem_BackgroundColor)
                    .Style.Add(HtmlTextWriterStyle.Visibility, "visible")

                    If nGroupMenuItemEnumerator > 0 Then
                        ' These handler strings are identical to the run-time ones, so the preview
                        ' markup carries the same script calls.
                        .Attributes.Add("onmouseover", "vmcShowGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "', '" & nMenuItem_ItemWidth & "', " & nGroup_PanelOffSetX & ", " & nGroup_PanelOffSetY & "); vmcChangeColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "');")
                        .Attributes.Add("onmouseout", "vmcHideGroupPanel('" & Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() & "', '" & Me.ID & "_vmc1G" & nMainMenuItemEnumerator.ToString() & "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "'); vmcRestoreColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "');")
                    Else
                        .Attributes.Add("onmouseover", "vmcChangeColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_RollOver_FontColor + "', '" + strMenuItem_RollOver_BackgroundColor + "')")
                        .Attributes.Add("onmouseout", "vmcRestoreColors('" + Me.ID & "_vmc1I" & nMainMenuItemEnumerator.ToString() + "', '" + strMenuItem_FontColor + "', '" + strMenuItem_BackgroundColor + "')")
                    End If


                End With
                _MenuItemTableCell_SubMenuCheck.Controls.Add(_MenuItemTableHyperLink)

                ' Add half page a cell for the submenu indicator 
                Dim _TableCell_MenuItemSubMenuIndicator As New TableCell
                With _TableCell_MenuItemSubMenuIndicator
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Width = 12
                End With
                ' The indicator cell is 12 wide and centred, as at run time.
                _MenuItemTableRow2.Controls.Add(_TableCell_MenuItemSubMenuIndicator)

                ' Add the Menu Item Sub Indicator Icon image ( If applicable ) 
                If strMenuItem_Icon_Url <> Nothing Then
                    ' Create the Image Control
                    Dim imgSubMenuIndicatorIcon As New Image
                    With imgSubMenuIndicatorIcon
                        .ImageUrl = strMenuItem_Icon_Url
                        .ImageAlign = ImageAlign.Middle
                        .Style.Add(HtmlTextWriterStyle.Left, nMenuItem_OffSet_X.ToString() & "px")
                        .Style.Add(HtmlTextWriterStyle.Top, nMenuItem_OffSet_Y.ToString() & "px")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                    End With
                    _TableCell_MenuItemSubMenuIndicator.Controls.Add(imgSubMenuIndicatorIcon)
                End If

                ' Add the Group Panel Splitter image
                If strGroup_PanelIcon <> "" Then

                    Dim _GroupPanelSplitter As New Image()
                    With _GroupPanelSplitter
                        .ImageAlign = ImageAlign.Middle
                        ' Unlike the run-time splitter, the preview splitter is positioned
                        ' relative, so its top offset shifts it vertically.
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Top, nMenuItem_OffSet_Y.ToString() & "px")
                        .ImageUrl = strGroup_PanelIcon
                    End With
                    _TableCell_MenuItemSubMenuIndicator.Controls.Add(_GroupPanelSplitter)

                    ' redefine the original menutableitem cells width to account for the submenu indicator
                    _MenuItemTableCell_SubMenuCheck.Width = Math.Max(nMenuItem_ItemWidth - 12, 0)
                End If

            Else
                'Else, make the Menuitem a non-hyperlink label

                ' Add the Label text value
                ' ---------------------------
                ' Add Ther Label cell
                ' ---------------------------

                Dim _MenuItemTableLabel As New Label()
                ' The preview label gets the item Name as its server ID and is shifted by the item
                ' offsets. Names must therefore be valid, unique control IDs here too.
                With _MenuItemTableLabel
                    .ID = strMenuItem_Name
                    .Text = strMenuItem_Value
                    .CssClass = strMenuItem_Css
                    .Font.Bold = bolMenuItem_FontBold
                    .Height = nMenuItem_ItemHeight
                    .Width = nMenuItem_ItemWidth
                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                    .Style.Add(HtmlTextWriterStyle.Left, nMenuItem_OffSet_X.ToString() & "px")
                    .Style.Add(HtmlTextWriterStyle.Top, nMenuItem_OffSet_Y.ToString() & "px")
                End With
                _MenuItemTableCell_SubMenuCheck.Controls.Add(_MenuItemTableLabel)

                'Add the submenu Indicator cell
                Dim _TableCell_MenuItemSubMenuIndicator As New TableCell
                ' Label items also get a 12-wide centred indicator cell in the preview, in place
                ' of the 16-wide non-breaking-space cell used at run time.
                With _TableCell_MenuItemSubMenuIndicator
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Width = 12
                End With
                _MenuItemTableRow2.Controls.Add(_TableCell_MenuItemSubMenuIndicator)
            End If ' close If statement - determine if part is a label or a hyperlink
        Next nMainMenuItemEnumerator


        'Add the new main leftpanel to the form
        _panelLeftNavigation.RenderControl(writer)

    End Sub

#End Region

End Class
