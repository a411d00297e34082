' Builds a vertical menu as a tree of server controls during initialisation, then writes only that
' tree when the page renders. OnInit adds a stylesheet link and a script include to the page. It
' then builds a container panel that holds an optional header image table and a menu table with
' one row per configured item; each item's ButtonStyle and hyperlink flag choose what goes into
' its cell. A second pass over the same items appends a hidden, absolutely positioned panel for
' each item that has group items. The item and its panel share an id scheme ("<ID>_vmcI<n>" and
' "<ID>_vmcG<n>") that the inline script handlers depend on. When there is no HTTP context, Render
' draws a simpler preview tree instead, and most settings live in ViewState-backed properties.
Option Explicit On
Option Strict On

Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO


'=============================================================================================================================================
'=============================================================================================================================================
'
'	vertical.menu.control.142 
'=============================================================================================================================================
'
'	ASP.NET - vb.net Control
'	Standard Vertical Menu AddOn Control for ASP.NET and VB.Net
'
'	Version 1.4.2	- Updated to .Net Framework 4.0
'
'=============================================================================================================================================
'=============================================================================================================================================
''' <summary>
''' The control renders a vertical menu with one table row per configured item, plus a hidden,
''' absolutely positioned panel for each item that has group items. ParseChildren(True,
''' "Vertical_MenuItems") makes the tag's inner markup fill that collection instead of becoming
''' child controls. The live tree is built in OnInit, and a separate preview is drawn when there
''' is no HTTP context.
''' </summary>
<DefaultProperty("Text"), _
    ToolboxData("<{0}:vmc_MenuControl_142 runat=server></{0}:vmc_MenuControl_142>"), _
    ParseChildren(True, "Vertical_MenuItems")> _
Public Class vmc_MenuControl_142

    Inherits WebControl
    'Declares a new instance of a the basic web.table as a viewstate object for the menu sub-items
    Public table As Web.UI.WebControls.Table
    ''' <summary>
    ''' The one collection instance handed out by Vertical_MenuItems. It is created with the
    ''' control, so the property never returns Nothing, and parsing the tag's inner markup fills
    ''' this object rather than the Controls collection.
    ''' </summary>
    Dim _MenuItems As New MenuItem_CollectionEditor

    '=============================================================================================================================================
    'Establish the renderer
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        'Make sure we are out of design mode
        If Context Is Nothing Then
            ' Context is Nothing only when the control is not running inside a request, such as on
            ' a design surface. The preview path clears the children and builds and writes its own
            ' tree, so it does not depend on anything OnInit built.
            RenderDesignMode(writer)
        Else
            ' Overriding Render and calling RenderContents directly skips the WebControl's own
            ' outer tag and its attributes, so only the children built in OnInit are written. If
            ' OnInit left no children because the control was disabled, nothing is written.
            RenderContents(writer)
        End If
    End Sub
       

    '=============================================================================================================================================
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

        ' The base call runs first so Init handlers attached to the control still fire before the
        ' child tree is replaced.
        MyBase.OnInit(e)

        'Clear Controls
        Controls.Clear()

        ' Controls.Clear runs before this test. A disabled control therefore has no children and
        ' registers no stylesheet or script, and Render writes nothing for it.
        If (Enabled = True) Then

            'Set the menu alignment property
            Dim Temp_MenuAlignment As String
            Temp_MenuAlignment = Nothing
            ' Left maps to "left", Right maps to "right", and Center, NotSet and any other value
            ' map to "center". An unset MenuAlignment reads as 0, which is Left, because the
            ' getter casts a missing ViewState entry.
            Select Case Me.MenuAlignment
                Case vmc_MenuControl_142._MenuAlignment.Left
                    Temp_MenuAlignment = "left"

                Case vmc_MenuControl_142._MenuAlignment.Center
                    Temp_MenuAlignment = "center"

                Case vmc_MenuControl_142._MenuAlignment.Right
                    Temp_MenuAlignment = "right"

                Case vmc_MenuControl_142._MenuAlignment.NotSet
                    Temp_MenuAlignment = "center"

                Case Else
                    Temp_MenuAlignment = "center"

            End Select

            'Add in the http link to our stylesheet to the page header
            Dim Temp_Html_Link As New Web.UI.HtmlControls.HtmlLink()
            ' The link is built by hand so it can go into the page head instead of next to the
            ' menu markup.
            Temp_Html_Link.Attributes.Add("type", "text/css")
            Temp_Html_Link.Attributes.Add("rel", "stylesheet")
            ' The href comes straight from CssStyleSheet_Url. When that property is unset, its
            ' getter returns String.Empty and the link is still added, with an empty href.
            Temp_Html_Link.Attributes.Add("href", Me.CssStyleSheet_Url)
            ' Page.Header exists only when the page's head element is marked runat=server; without
            ' that, this line fails because Header is Nothing.
            Page.Header.Controls.Add(Temp_Html_Link)

            'RegisterClientScriptInclude
            Dim cs As ClientScriptManager = Page.ClientScript
            ' The control's runtime type is the registration key, so every instance of this
            ' control on a page shares one registration.
            Dim vmc_js_Type As Type = Me.GetType()

            ' The check against key "vmc" means that when several menus sit on one page, only the
            ' first one emits the script tag. The others rely on the script being present.
            If Not cs.IsClientScriptIncludeRegistered(vmc_js_Type, "vmc") Then
                ' The script is served as an embedded web resource named "MenuControl.vmc.js" from
                ' the assembly of the control's type. The handler functions named in the
                ' attributes below are called by those names.
                cs.RegisterClientScriptInclude("vmc", cs.GetWebResourceUrl(vmc_js_Type, "MenuControl.vmc.js"))

            End If

            'Set up base constants for the menu items
            Dim TempObject As MenuItem_CollectionEditor
            ' TempObject is the same collection object as _MenuItems, not a copy, so both loops
            ' below read the current items.
            TempObject = Me.Vertical_MenuItems

            'Do a base group count
            Dim MenuGroupItemCount As Integer
            MenuGroupItemCount = 0

            'Do a base menu item count
            Dim MenuItem_Count As Integer
            ' This count bounds both the menu-item loop and the group-panel loop. When it is zero,
            ' OnInit exits after adding a placeholder cell.
            MenuItem_Count = TempObject.GetCount

            'Set up the menu Item basic variables
            Dim mi_Name As String = Nothing
            ' These locals live across iterations. The first loop reassigns every one of them from
            ' the current item before use, so no value carries over from the previous item.
            Dim mi_Value As String = Nothing
            Dim mi_ButtonStyle As String = Nothing
            Dim mi_MenuItem_IsHyperLink As Boolean = False
            Dim mi_MenuItem_Url As String = Nothing
            Dim mi_MenuItem_URL_Target As String = Nothing
            Dim mi_Css As String = Nothing
            Dim mi_FontBold As Boolean = False
            Dim mi_FontColor As String = Nothing
            Dim mi_BackgroundColor As String = Nothing
            Dim mi_MenuItem_OffSet_X As Integer = 0
            Dim mi_MenuItem_OffSet_Y As Integer = 0
            Dim mi_ShowUnderline As Boolean = False
            Dim mi_MenuItem_ItemHeight As Integer = 0
            Dim mi_MenuItem_ItemWidth As Integer = 0
            Dim mi_MenuItem_Icon_Url As String = Nothing
            Dim mi_MenuItem_Text_Alignment As String = Nothing
            Dim mi_MenuItem_Image_Url As String = Nothing
            Dim mi_MenuItem_RollOver_ImageUrl As String = Nothing
            Dim mi_MenuItem_RollOver_FontColor As String = Nothing
            Dim mi_MenuItem_RollOver_BackgroundColor As String = Nothing


            'Set up the base Group Panels based on these menu items
            Dim GroupItems As Group_CollectionEditor
            ' The group panel settings are read again from the current menu item in each loop that
            ' needs them, so they always match the item being built.
            Dim GroupItemCount As Integer = 0
            Dim Group_PanelCss As String = Nothing
            Dim Group_PanelBackgroundColor As String = Nothing
            Dim Group_PanelIcon As String = Nothing
            Dim Group_PanelCellPadding As Integer = 0
            Dim Group_PanelCellSpacing As Integer = 0
            Dim Group_PanelHeight As Integer = 0
            Dim Group_PanelWidth As Integer = 0
            Dim Group_PanelOffSetX As Integer = 0
            Dim Group_PanelOffSetY As Integer = 0

            'Establish the basic web.label for each cell
            Dim vmcI As Web.UI.WebControls.Label

            'Establish the Web.Link
            Dim vmcI1Href As Web.UI.WebControls.HyperLink

            'Establish the Web.Button
            Dim vmcI2Btn As Web.UI.WebControls.HyperLink

            'Establish a Button-Image 
            Dim vmcI4ImgBtn As Web.UI.WebControls.HyperLink

            'Establish a Roll Over Image 
            Dim ROimg As Web.UI.WebControls.Image

            'Create the base Menu box that houses the table
            Dim vmc_menu_container As New Web.UI.LiteralControl()
            ' The literal is the first child, so its HTML comment is written before the menu
            ' panel.
            vmc_menu_container.Text = "<!-- cyneVik.menu vmc_menuControl V1.4.1.3 for ASP.NET -->" + vbNewLine
            Controls.Add(vmc_menu_container)

            'Create the base Panel that houses the table
            Dim vmcShowMenu As New Web.UI.WebControls.Panel

            With vmcShowMenu
                ' The panel's server ID comes from the control ID. For example, ID "nav" gives
                ' "nav_panelVMC", and an empty ID gives "_panelVMC".
                .ID = Me.ID & "_panelVMC"
                .Visible = Me.Visible
                .Width = Me.Width
                ' z-index takes the ZIndex property as it is. If that property was never set, its
                ' getter returns String.Empty and the style value is empty.
                .Style.Add(HtmlTextWriterStyle.ZIndex, Me.ZIndex)
                ' Width is also written into the style as text. For example, a width of 200 pixels
                ' becomes "200px", and an empty Unit becomes an empty string.
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                ' An automatic left and right margin centres the fixed-width panel inside its
                ' parent.
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            End With

            Controls.Add(vmcShowMenu)


            'If you have entered a Menu Header Image Url AND it is not BLANK, then place the Header
            If Me.MenuHeaderImageURL <> "" Then


                'Add in the Menu Header Image 
                Dim vmc_HeaderImageTable As New Web.UI.WebControls.Table()

                ' The header image gets its own one-cell table. The MenuHeaderImageURL getter
                ' never returns Nothing, so the comparison with "" above is enough to skip this
                ' block when no path is set.
                With vmc_HeaderImageTable
                    .CellPadding = 0
                    .CellSpacing = 0
                    .Width = Me.Width
                    .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                    .BackColor = Me.BackColor

                End With

                ' The header table is added to the panel before the menu table, so it renders
                ' above the menu rows.
                vmcShowMenu.Controls.Add(vmc_HeaderImageTable)


                Dim vmc_tblRow_HeaderImageTable As New Web.UI.WebControls.TableRow
                vmc_HeaderImageTable.Controls.Add(vmc_tblRow_HeaderImageTable)

                Dim vmc_tblCell_FooterImageTable As Web.UI.WebControls.TableCell
                vmc_tblCell_FooterImageTable = New Web.UI.WebControls.TableCell
                vmc_tblRow_HeaderImageTable.Controls.Add(vmc_tblCell_FooterImageTable)


                Dim BackTitleBarImage As New Web.UI.WebControls.Image
                With BackTitleBarImage
                    .ImageAlign = ImageAlign.Middle
                    ' The Image control resolves an app-relative "~/" path itself when it renders,
                    ' so the raw property value is assigned.
                    .ImageUrl = Me.MenuHeaderImageURL
                End With
                vmc_tblCell_FooterImageTable.Controls.Add(BackTitleBarImage)

            End If

            ' This table displays the wrapper frame
            Dim table As New Web.UI.WebControls.Table
            ' This local variable hides the public field named table. The field is not assigned
            ' anywhere in this method, and all rows go into this local table.
            With table
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Me.Width
                .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
                .BackColor = Me.BackColor

            End With

            'Add the Background Image
            vmcShowMenu.Controls.Add(table)

            ' Grab the 'Groups' data - if the is no menu item present, exit
            Dim nextRow As Web.UI.WebControls.TableRow

            ' The first row is added before the item count is tested. With no items it holds the
            ' placeholder cell. With items it stays as a row without cells, ahead of the item
            ' rows.
            nextRow = New Web.UI.WebControls.TableRow
            table.Controls.Add(nextRow)

            Dim menuCell As Web.UI.WebControls.TableCell
            ' With no items, a single cell with the id "_td_Vertical_Spacer" and the control's
            ' type name as text is added. Exit Sub then skips both loops, so no group panels are
            ' created.
            If MenuItem_Count = 0 Then
                'create menu title Cell element
                menuCell = New Web.UI.WebControls.TableCell()
                With menuCell
                    .Attributes.Add("id", "_td_Vertical_Spacer")
                    .Text = "Vertical_MenuControl_142"
                End With
                'No menu items, exit loop
                nextRow.Controls.Add(menuCell)
                Exit Sub
            End If

            'Base count for item
            Dim PhysicalMenuItemCount As Integer = 0

            ' First pass: builds one table row per menu item. The index doubles as the suffix of
            ' every client id for that item.
            For PhysicalMenuItemCount = 0 To MenuItem_Count - 1

                'Grab the MenuItems
                mi_Name = TempObject(PhysicalMenuItemCount).Name
                mi_Value = TempObject(PhysicalMenuItemCount).Value
                mi_ButtonStyle = CStr(TempObject(PhysicalMenuItemCount).ButtonStyle)
                mi_MenuItem_IsHyperLink = TempObject(PhysicalMenuItemCount).MenuItem_IsHyperLink
                mi_MenuItem_Url = TempObject(PhysicalMenuItemCount).MenuItem_Url
                mi_MenuItem_URL_Target = CStr(TempObject(PhysicalMenuItemCount).MenuItem_URL_Target)
                mi_Css = TempObject(PhysicalMenuItemCount).MenuItem_Css
                mi_FontBold = TempObject(PhysicalMenuItemCount).MenuItem_FontBold
                mi_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_FontColor
                mi_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_BackgroundColor
                mi_MenuItem_OffSet_X = TempObject(PhysicalMenuItemCount).MenuItem_OffSet_X
                mi_MenuItem_OffSet_Y = TempObject(PhysicalMenuItemCount).MenuItem_OffSet_Y
                mi_ShowUnderline = TempObject(PhysicalMenuItemCount).MenuItem_ShowUnderline
                mi_MenuItem_ItemHeight = TempObject(PhysicalMenuItemCount).MenuItem_ItemHeight
                mi_MenuItem_ItemWidth = TempObject(PhysicalMenuItemCount).MenuItem_ItemWidth
                mi_MenuItem_Icon_Url = TempObject(PhysicalMenuItemCount).MenuItem_Icon_Url
                mi_MenuItem_Text_Alignment = CStr(TempObject(PhysicalMenuItemCount).MenuItem_Text_Alignment)
                mi_MenuItem_Image_Url = TempObject(PhysicalMenuItemCount).MenuItem_Image_Url
                mi_MenuItem_RollOver_ImageUrl = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_ImageUrl
                mi_MenuItem_RollOver_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_FontColor
                mi_MenuItem_RollOver_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_BackgroundColor
                ' MenuGroupItemCount comes from the collection's Count, while GroupItemCount below
                ' comes from GetCount. Only the plain-link branch of ButtonStyle "0" tests
                ' MenuGroupItemCount; the other link branches test GroupItemCount.
                MenuGroupItemCount = TempObject(PhysicalMenuItemCount).GroupItems.Count

                ' A link with empty text would show nothing, so it gets a generated caption. For
                ' example, item index 3 becomes "_3". Non-link items keep their empty value.
                If mi_Value = "" And mi_MenuItem_IsHyperLink = True Then
                    mi_Value = "_" + PhysicalMenuItemCount.ToString
                End If

                'REdefine target
                Dim UTarget As String = Nothing
                ' The target enum is converted to its number as text and mapped: 0 gives _self, 1
                ' gives _blank, 2 gives _parent, 3 gives _search, 4 gives _self, 5 gives _top, and
                ' anything else gives _self.
                Select Case mi_MenuItem_URL_Target

                    Case CStr(0)
                        UTarget = "_self"
                    Case CStr(1)
                        UTarget = "_blank"
                    Case CStr(2)
                        UTarget = "_parent"
                    Case CStr(3)
                        UTarget = "_search"
                    Case CStr(4)
                        UTarget = "_self"
                    Case CStr(5)
                        UTarget = "_top"
                    Case Else
                        UTarget = "_self"
                End Select
                Dim txtAlign As String = Nothing
                ' The alignment is mapped the same way: 0 gives left, 1 gives center, 2 gives
                ' right, and 3 or any other value gives left.
                Select Case mi_MenuItem_Text_Alignment

                    Case CStr(0)
                        txtAlign = "left"
                    Case CStr(1)
                        txtAlign = "center"
                    Case CStr(2)
                        txtAlign = "right"
                    Case CStr(3)
                        txtAlign = "left"
                    Case Else
                        txtAlign = "left"
                End Select

                'Grab the Menu Items "Group" Data! - Per menu item -
                GroupItems = TempObject(PhysicalMenuItemCount).GroupItems

                'Do a base group count
                GroupItemCount = GroupItems.GetCount

                'Grab the Group Item panel data
                Group_PanelCss = TempObject(PhysicalMenuItemCount).Group_PanelCss
                Group_PanelHeight = TempObject(PhysicalMenuItemCount).Group_PanelHeight
                Group_PanelWidth = TempObject(PhysicalMenuItemCount).Group_PanelWidth
                Group_PanelOffSetX = TempObject(PhysicalMenuItemCount).Group_PanelOffSetX
                Group_PanelOffSetY = TempObject(PhysicalMenuItemCount).Group_PanelOffSetY
                Group_PanelBackgroundColor = TempObject(PhysicalMenuItemCount).Group_PanelBackgroundColor
                Group_PanelIcon = TempObject(PhysicalMenuItemCount).Group_PanelIcon
                Group_PanelCellPadding = TempObject(PhysicalMenuItemCount).Group_PanelCellPadding
                Group_PanelCellSpacing = TempObject(PhysicalMenuItemCount).Group_PanelCellSpacing

                'Begin foreach loop of MenuItems
                Dim tbl_Row_MenuItem As Web.UI.WebControls.TableRow
                ' Each item gets its own row in the menu table, after the leading row added above
                ' the loop.
                tbl_Row_MenuItem = New Web.UI.WebControls.TableRow
                table.Controls.Add(tbl_Row_MenuItem)

                Dim tblCell As Web.UI.WebControls.TableCell

                tblCell = New Web.UI.WebControls.TableCell()

                ' The cell size is set twice, through the Height and Width properties and as
                ' explicit pixel styles. For example, an item height of 30 becomes "height:30px"
                ' in the style.
                With tblCell
                    .CssClass = mi_Css
                    .Height = mi_MenuItem_ItemHeight
                    .Width = mi_MenuItem_ItemWidth
                    .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                    .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, txtAlign)

                    'If we are offset - then adjust by margin
                    If mi_MenuItem_OffSet_X <> 0 Then

                        ' The offsets become padding inside the cell, not a position shift. An X
                        ' offset of 10 gives "padding-left:10px", and a zero offset adds no
                        ' padding style at all.
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, mi_MenuItem_OffSet_X.ToString + "px")
                    End If

                    If mi_MenuItem_OffSet_Y <> 0 Then
                        .Style.Add(HtmlTextWriterStyle.PaddingTop, mi_MenuItem_OffSet_Y.ToString + "px")
                    End If
                End With
                tbl_Row_MenuItem.Controls.Add(tblCell)

                'What appearnace is it to take
                Select Case mi_ButtonStyle
                    ' ButtonStyle is compared as text, from "0" to "3", and each value has a
                    ' non-link form and a link form. Any other value matches no Case, so the cell
                    ' stays empty.
                    Case CStr(0)
                        'Standard Attributes
                        If mi_MenuItem_IsHyperLink = False Then
                            ' The non-link form of style "0" is a sized Label. It has no client id
                            ' and no mouse handlers, so the script never touches it.
                            vmcI = New Web.UI.WebControls.Label
                            With vmcI
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)
                                .Font.Underline = mi_ShowUnderline

                                If mi_FontColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)

                                End If

                                If mi_BackgroundColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, mi_BackgroundColor)
                                End If

                                'Font bold?
                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                ' Label text is HTML-encoded by ASP.NET when the label renders.
                                .Text = mi_Value
                            End With
                            tblCell.Controls.Add(vmcI)
                        Else
                            'ButtonStyle Three
                            vmcI1Href = New Web.UI.WebControls.HyperLink
                            With vmcI1Href
                                ' The id is set as a raw attribute, not through ID, so the
                                ' rendered id is exactly "<ID>_vmcI<n>" with no naming-container
                                ' prefix. For example, ID "nav" and item 2 give "nav_vmcI2". The
                                ' handler strings rely on that exact value.
                                .Attributes.Add("id", Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString)
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .Font.Underline = mi_ShowUnderline
                                .Text = mi_Value
                                ' HyperLink resolves an app-relative NavigateUrl when it renders,
                                ' so "~/" paths work here.
                                .NavigateUrl = mi_MenuItem_Url
                                .Target = UTarget

                                If mi_FontColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)
                                End If

                                If mi_BackgroundColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, mi_BackgroundColor)
                                End If

                                'Font bold?
                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If


                                ' check for group items, if not zero, they attach an event handler
                                If MenuGroupItemCount > 0 Then
                                    ' The handlers are added only when the item has group items.
                                    ' The last argument is the control's Height value as a bare
                                    ' number, so a height of 300px passes 300, and an unset height
                                    ' passes 0.
                                    .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "', " + Me.Height.Value.ToString + ");")
                                    .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "');")
                                End If
                            End With
                            tblCell.Controls.Add(vmcI1Href)

                        End If


                        'ButtonStyle Two
                    Case CStr(1)
                        'Standard Attributes
                        If mi_MenuItem_IsHyperLink = False Then
                            ' The non-link form of style "1" sets no size, only the CSS class,
                            ' colours, weight and text. The label follows the cell's size.
                            Dim vmcI2 = New Web.UI.WebControls.Label
                            With vmcI2
                                .CssClass = mi_Css
                                .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)

                                If mi_FontColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)
                                End If

                                If mi_BackgroundColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, mi_BackgroundColor)
                                End If

                                'Font bold?
                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                .Text = mi_Value
                            End With
                            tblCell.Controls.Add(vmcI2)
                        Else
                            'ButtonStyle Four
                            'vmcI2Btn
                            vmcI2Btn = New Web.UI.WebControls.HyperLink
                            With vmcI2Btn
                                ' The raw id "<ID>_vmcI<n>" is what the colour and panel script
                                ' calls below look up.
                                .Attributes.Add("id", Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString)
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .Font.Underline = mi_ShowUnderline

                                If mi_FontColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)
                                End If

                                'Background Color
                                If mi_BackgroundColor <> "" Then
                                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, mi_BackgroundColor)
                                End If

                                'Font bold?
                                If mi_FontBold = True Then
                                    .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                                End If

                                .Text = mi_Value
                                .NavigateUrl = mi_MenuItem_Url
                                .Target = UTarget

                                ' With group items, the handlers both toggle the panel and swap
                                ' colours. The third argument here is the item height as quoted
                                ' text, for example '30'. Mouseout restores the item's own font
                                ' and background colours, and an empty colour is passed as ''.
                                If GroupItemCount > 0 Then
                                    .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "', '" + CStr(mi_MenuItem_ItemHeight) + "'); vmcChangeColors('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + mi_MenuItem_RollOver_FontColor + "', '" + mi_MenuItem_RollOver_BackgroundColor + "');")
                                    .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "'); vmcRestoreColors('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + mi_FontColor + "', '" + mi_BackgroundColor + "');")
                                Else
                                    ' Without group items, only the colour swap is wired. No panel
                                    ' with the id "<ID>_vmcG<n>" is built for this item in the
                                    ' second pass.
                                    .Attributes.Add("onmouseover", "vmcChangeColors('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + mi_MenuItem_RollOver_FontColor + "', '" + mi_MenuItem_RollOver_BackgroundColor + "');")
                                    .Attributes.Add("onmouseout", "vmcRestoreColors('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + mi_FontColor + "', '" + mi_BackgroundColor + "');")
                                End If


                            End With
                            tblCell.Controls.Add(vmcI2Btn)

                        End If


                    Case CStr(2)

                        'ButtonStyle Five
                        'vmcI3Img
                        If mi_MenuItem_IsHyperLink = False Then
                            ' The non-link form of style "2" is a plain image. The item value
                            ' becomes its alternate text, so the value is not shown as visible
                            ' text.
                            Dim vmcI3Image = New Web.UI.WebControls.Image
                            With vmcI3Image
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .ImageAlign = ImageAlign.Middle
                                .ImageUrl = mi_MenuItem_Image_Url
                                .AlternateText = mi_Value
                            End With
                            tblCell.Controls.Add(vmcI3Image)
                        Else
                            'ButtonStyle six
                            vmcI4ImgBtn = New Web.UI.WebControls.HyperLink
                            ' The link form of style "2" gives the HyperLink an ImageUrl. A
                            ' HyperLink with an ImageUrl renders an img inside the anchor and uses
                            ' Text as the image's alternate text.
                            With vmcI4ImgBtn
                                .Attributes.Add("id", Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString)
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .Text = mi_Value
                                .NavigateUrl = mi_MenuItem_Url
                                .Target = UTarget
                                .ImageUrl = mi_MenuItem_Image_Url

                                ' Only the panel show and hide calls are wired here. Image links
                                ' in this style get no colour swap.
                                If GroupItemCount > 0 Then
                                    .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "', '" + CStr(mi_MenuItem_ItemHeight) + "');")
                                    .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "');")
                                End If
                            End With
                            tblCell.Controls.Add(vmcI4ImgBtn)
                        End If

                    Case CStr(3)

                        'ButtonStyle Seven
                        'vmcI5Img
                        If mi_MenuItem_IsHyperLink = False Then
                            ' The non-link form of style "3" renders the same way as the non-link
                            ' form of style "2".
                            Dim vmcI5Image = New Web.UI.WebControls.Image
                            With vmcI5Image
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .ImageAlign = ImageAlign.Middle
                                .ImageUrl = mi_MenuItem_Image_Url
                                .AlternateText = mi_Value
                            End With
                            tblCell.Controls.Add(vmcI5Image)
                        Else
                            'ButtonStyle eight
                            vmcI4ImgBtn = New Web.UI.WebControls.HyperLink
                            ' No ImageUrl is set on this link. The rollover image added below as a
                            ' child supplies the link's visible content.
                            With vmcI4ImgBtn
                                .Attributes.Add("id", Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString)
                                .CssClass = mi_Css
                                .Height = mi_MenuItem_ItemHeight
                                .Width = mi_MenuItem_ItemWidth
                                .Style.Add(HtmlTextWriterStyle.Height, mi_MenuItem_ItemHeight.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Width, mi_MenuItem_ItemWidth.ToString + "px")
                                .Text = mi_Value
                                .NavigateUrl = mi_MenuItem_Url
                                .Target = UTarget
                                If GroupItemCount > 0 Then
                                    ' The same panel show and hide calls as style "2", with the
                                    ' item height passed as quoted text.
                                    .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "', '" + CStr(mi_MenuItem_ItemHeight) + "');")
                                    .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "');")
                                End If
                            End With
                            tblCell.Controls.Add(vmcI4ImgBtn)

                            'The Roll over image for the OnMouseOver Event
                            ROimg = New Web.UI.WebControls.Image
                            With ROimg
                                .Attributes.Add("id", Me.ID + "_vmcROI" + PhysicalMenuItemCount.ToString)  'ROI = RollOver Image
                                .AlternateText = mi_Value
                                ' ImageUrl is resolved by the Image control at render time, but
                                ' the same path inside the script strings below has to be resolved
                                ' explicitly.
                                .ImageUrl = mi_MenuItem_Image_Url
                                .ImageAlign = ImageAlign.Middle

                                If mi_MenuItem_RollOver_ImageUrl <> "" Then
                                    ' These URLs go straight into script text, which ASP.NET
                                    ' does not resolve, so it is resolved here: "~/img/on.png"
                                    ' becomes "/img/on.png" at the site root. The
                                    ' swap is wired only when a rollover image is set.
                                    .Attributes.Add("onmouseover", "vmcSwapImage('" + Me.ID + "_vmcROI" + PhysicalMenuItemCount.ToString + "', '" + ResolveUrl(mi_MenuItem_RollOver_ImageUrl) + "');")
                                End If

                                ' The restore handler is added only when a base image exists. With
                                ' a rollover image but no base image, the swapped image is never
                                ' put back on mouseout.
                                If mi_MenuItem_Image_Url <> "" Then
                                    .Attributes.Add("onmouseout", "vmcRestoreImage('" + Me.ID + "_vmcROI" + PhysicalMenuItemCount.ToString + "', '" + ResolveUrl(mi_MenuItem_Image_Url) + "');")
                                End If
                            End With

                            ' Because this link has a child control and no ImageUrl, HyperLink
                            ' renders the child image instead of writing its Text.
                            vmcI4ImgBtn.Controls.Add(ROimg)

                        End If

                End Select

            Next PhysicalMenuItemCount

            'DO THE GROUP MENU ITEMS - FOR LOOP START!!!
            Dim GroupItemName As String = Nothing
            ' The locals for the group pass are declared once and reassigned from each group item
            ' before they are used.
            Dim GroupItemValue As String = Nothing
            Dim Group_IsHyperLink As Boolean = False
            Dim Group_Url As String = Nothing
            Dim Group_URL_Target As String = Nothing
            Dim Group_Css As String = Nothing
            Dim Group_FontBold As Boolean = False
            Dim Group_FontColor As String = Nothing
            Dim Group_BackgroundColor As String = Nothing
            Dim Group_OffSet_X As Integer = 0
            Dim Group_OffSet_Y As Integer = 0
            Dim Group_ShowUnderline As Boolean = False
            Dim Group_ItemHeight As Integer = 0
            Dim Group_ItemWidth As Integer = 0
            Dim Group_Icon_Url As String = Nothing
            Dim Group_Text_Alignment As String = Nothing
            Dim Group_Image_Url As String = Nothing
            Dim Group_RollOver_ImageUrl As String = Nothing
            Dim Group_RollOver_FontColor As String = Nothing
            Dim Group_RollOver_BackgroundColor As String = Nothing
            ' The inner loop uses this index as the suffix of each group link's id, for example
            ' "nav_vmcG2MI0".
            Dim GroupItem_Index As Integer = 0

            'Add in the group data
            For PhysicalMenuItemCount = 0 To MenuItem_Count - 1

                'Redefine all the variables
                'Get the physical item count of child MenuGroupItems
                GroupItems = TempObject(PhysicalMenuItemCount).GroupItems
                ' Second pass: runs only after every menu row exists, so all group panels are
                ' added after the menu panel in the control's children.
                GroupItemCount = GroupItems.GetCount

                'Set up basic menu item variables
                mi_MenuItem_ItemWidth = TempObject(PhysicalMenuItemCount).MenuItem_ItemWidth
                mi_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_FontColor
                mi_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_BackgroundColor
                mi_MenuItem_RollOver_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_FontColor
                mi_MenuItem_RollOver_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_BackgroundColor

                'Set up the Group Panels based on these menu items
                Group_PanelCss = TempObject(PhysicalMenuItemCount).Group_PanelCss
                Group_PanelHeight = TempObject(PhysicalMenuItemCount).Group_PanelHeight
                Group_PanelWidth = TempObject(PhysicalMenuItemCount).Group_PanelWidth
                Group_PanelOffSetX = TempObject(PhysicalMenuItemCount).Group_PanelOffSetX
                Group_PanelOffSetY = TempObject(PhysicalMenuItemCount).Group_PanelOffSetY
                Group_PanelBackgroundColor = TempObject(PhysicalMenuItemCount).Group_PanelBackgroundColor
                Group_PanelCellSpacing = TempObject(PhysicalMenuItemCount).Group_PanelCellSpacing
                Group_PanelCellPadding = TempObject(PhysicalMenuItemCount).Group_PanelCellPadding

                ' check for group items, if present create html and hyperlinks
                If GroupItemCount > 0 Then

                    'Determine the Group Panel Location
                    'Establish the Top Left Corner of the display envelope
                    'Grab the Group Panel container
                    Dim theGroupPanel As New Web.UI.WebControls.Panel

                    'Grab the Group Panels WebControl
                    With theGroupPanel

                        ' The panel's pixel size comes from the menu item's group panel settings,
                        ' not from the group items.
                        .Height = Group_PanelHeight
                        .Width = Group_PanelWidth
                        ' The raw id "<ID>_vmcG<n>" must match the second argument in the owning
                        ' item's handler calls. For example, item 2 of "nav" pairs "nav_vmcI2"
                        ' with "nav_vmcG2".
                        .Attributes.Add("id", Me.ID & "_vmcG" & PhysicalMenuItemCount.ToString)
                        .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                        ' Absolute position and hidden visibility keep the panel out of the page
                        ' flow until the script shows it. The z-index of 1000 is meant to put it
                        ' above the menu.
                        .Style.Add(HtmlTextWriterStyle.Position, "absolute")
                        .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")

                        ' The panel carries its own show and hide handlers, so it stays open while
                        ' the pointer moves from the item onto the panel. Like style "0", it
                        ' passes the control's Height value as a bare number.
                        .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "', " + Me.Height.Value.ToString + ")")
                        .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmcI" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "')")

                    End With

                    ' The panel is added to the control itself, not to the menu table, so it
                    ' renders after the whole menu panel and is positioned only through its
                    ' styles.
                    Me.Controls.Add(theGroupPanel)


                    Dim table2 As New Web.UI.WebControls.Table

                    'Set up group panel details
                    With table2
                        ' The inner table takes the same size as the panel, and its padding and
                        ' spacing come from the item's group panel settings.
                        .Width = Group_PanelWidth
                        .Height = Group_PanelHeight
                        .CellPadding = Group_PanelCellPadding
                        .CellSpacing = Group_PanelCellSpacing

                        ' A Color structure compared with Nothing matches Color.Empty. So the 1px
                        ' solid border appears only when the control's BorderColor has been set.
                        If Not (BorderColor = Nothing) Then
                            .BorderColor = BorderColor
                            .BorderStyle = BorderStyle.Solid
                            .BorderWidth = CType(1, Unit)
                        End If

                        If Group_PanelCss <> "" Then
                            .CssClass = Group_PanelCss
                        End If

                        If Group_PanelBackgroundColor <> "" Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Group_PanelBackgroundColor)
                        End If

                        ' Relative position at 0,0 keeps the table at the top-left of its
                        ' absolutely positioned panel.
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Left, "0px")
                        .Style.Add(HtmlTextWriterStyle.Top, "0px")
                    End With

                    theGroupPanel.Controls.Add(table2)


                    ' The single row and top-aligned cell only wrap the table that holds the group
                    ' rows.
                    Dim tblRow_Icon As New Web.UI.WebControls.TableRow
                    table2.Controls.Add(tblRow_Icon)

                    Dim tblCell_Icon As New Web.UI.WebControls.TableCell

                    With tblCell_Icon

                        .VerticalAlign = VerticalAlign.Top

                    End With

                    tblRow_Icon.Controls.Add(tblCell_Icon)

                    'Set up the Group table
                    Dim table3 As New Web.UI.WebControls.Table

                    With table3
                        .CellPadding = 0
                        .CellSpacing = 0
                        ' The whole group table takes the width of the first group item. Index 0
                        ' exists here because this block runs only when GroupItemCount is above
                        ' zero.
                        .Width = GroupItems(0).Group_ItemWidth
                        .Style.Add(HtmlTextWriterStyle.Width, CStr(GroupItems(0).Group_ItemWidth) + "px")
                    End With

                    tblCell_Icon.Controls.Add(table3)


                    'Group menu items
                    For GroupItem_Index = 0 To GroupItemCount - 1

                        'Grab the MenuItems
                        GroupItemName = GroupItems(GroupItem_Index).Name
                        GroupItemValue = GroupItems(GroupItem_Index).Value
                        Group_IsHyperLink = GroupItems(GroupItem_Index).Group_IsHyperLink
                        Group_Url = GroupItems(GroupItem_Index).Group_Url
                        Group_URL_Target = CStr(GroupItems(GroupItem_Index).Group_URL_Target)
                        Group_Css = GroupItems(GroupItem_Index).Group_Css
                        Group_FontBold = GroupItems(GroupItem_Index).Group_FontBold
                        Group_FontColor = GroupItems(GroupItem_Index).Group_FontColor
                        Group_BackgroundColor = GroupItems(GroupItem_Index).Group_BackgroundColor
                        Group_OffSet_X = GroupItems(GroupItem_Index).Group_OffSet_X
                        Group_OffSet_Y = GroupItems(GroupItem_Index).Group_OffSet_Y
                        Group_ShowUnderline = GroupItems(GroupItem_Index).Group_ShowUnderline
                        Group_ItemHeight = GroupItems(GroupItem_Index).Group_ItemHeight
                        Group_ItemWidth = GroupItems(GroupItem_Index).Group_ItemWidth
                        Group_Icon_Url = GroupItems(GroupItem_Index).Group_Icon_Url
                        Group_Text_Alignment = CStr(GroupItems(GroupItem_Index).Group_Text_Alignment)
                        Group_Image_Url = GroupItems(GroupItem_Index).Group_Image_Url
                        Group_RollOver_ImageUrl = GroupItems(GroupItem_Index).Group_RollOver_ImageUrl
                        Group_RollOver_FontColor = GroupItems(GroupItem_Index).Group_RollOver_FontColor
                        Group_RollOver_BackgroundColor = GroupItems(GroupItem_Index).Group_RollOver_BackgroundColor

                        'Set up the Group Panels based on these menu items
                        'redefine group panel base constants
                        Group_PanelHeight = TempObject(PhysicalMenuItemCount).Group_PanelHeight
                        Group_PanelWidth = TempObject(PhysicalMenuItemCount).Group_PanelWidth
                        Group_PanelOffSetX = TempObject(PhysicalMenuItemCount).Group_PanelOffSetX
                        Group_PanelOffSetY = TempObject(PhysicalMenuItemCount).Group_PanelOffSetY

                        'Redefine Target
                        Select Case Group_URL_Target
                            ' The group target is overwritten in place, turning the number text
                            ' into a target name with the same mapping as the menu items (0 or 4
                            ' gives _self, 1 gives _blank, and so on).
                            Case CStr(0)
                                Group_URL_Target = "_self"
                            Case CStr(1)
                                Group_URL_Target = "_blank"
                            Case CStr(2)
                                Group_URL_Target = "_parent"
                            Case CStr(3)
                                Group_URL_Target = "_search"
                            Case CStr(4)
                                Group_URL_Target = "_self"
                            Case CStr(5)
                                Group_URL_Target = "_top"
                            Case Else
                                Group_URL_Target = "_self"
                        End Select

                        'Redefine Text Alignment
                        Select Case Group_Text_Alignment
                            ' The group alignment is also replaced in place: 1 gives center, 2
                            ' gives right, and anything else gives left.
                            Case CStr(0)
                                Group_Text_Alignment = "left"
                            Case CStr(1)
                                Group_Text_Alignment = "center"
                            Case CStr(2)
                                Group_Text_Alignment = "right"
                            Case CStr(3)
                                Group_Text_Alignment = "left"
                            Case Else
                                Group_Text_Alignment = "left"
                        End Select

                        'Add the group menu item
                        Dim tbl_GroupItem As Web.UI.WebControls.TableRow
                        ' Each group item gets its own row in the group table, in collection
                        ' order.
                        tbl_GroupItem = New Web.UI.WebControls.TableRow
                        table3.Controls.Add(tbl_GroupItem)

                        Dim GroupTableCell As Web.UI.WebControls.TableCell

                        'Add the Label for the item
                        GroupTableCell = New Web.UI.WebControls.TableCell()
                        ' A TableCell writes its Text only when it has no child controls. Both
                        ' branches below add a child, so that child's output is what appears in
                        ' the cell.
                        GroupTableCell.Text = GroupItemValue
                        GroupTableCell.CssClass = Group_Css
                        GroupTableCell.Height = Group_ItemHeight
                        GroupTableCell.Width = Group_ItemWidth
                        ' nowrap keeps each group caption on one line, so a long caption widens
                        ' the cell instead of wrapping.
                        GroupTableCell.Style.Add("white-space", "nowrap")
                        GroupTableCell.VerticalAlign = Web.UI.WebControls.VerticalAlign.Top
                        GroupTableCell.Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
                        GroupTableCell.Style.Add(HtmlTextWriterStyle.TextAlign, Group_Text_Alignment)
                        tbl_GroupItem.Controls.Add(GroupTableCell)

                        'Is the Group Item a link or not?
                        If Group_IsHyperLink = True Then

                            'Populate hyperlink button 
                            Dim GroupItem_HyperLink As New Web.UI.WebControls.HyperLink

                            With GroupItem_HyperLink
                                ' The raw id combines the panel id and the group index, for
                                ' example "nav_vmcG2MI0". The two handlers below pass this same
                                ' string.
                                .Attributes.Add("id", Me.ID & "_vmcG" & PhysicalMenuItemCount.ToString & "MI" & GroupItem_Index.ToString)
                                .CssClass = Group_Css
                                .NavigateUrl = Group_Url
                                .Target = Group_URL_Target
                                .Font.Underline = Group_ShowUnderline
                                .Height = Group_ItemHeight
                                .Width = Group_ItemWidth
                                ' The colour and background styles are added even when their
                                ' values are empty.
                                .Style.Add(HtmlTextWriterStyle.Color, Group_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Group_BackgroundColor)
                                ' The group link swaps to its rollover colours on mouseover and
                                ' passes its normal colours back on mouseout, following the same
                                ' pattern as the top-level items.
                                .Attributes.Add("onmouseover", "vmcChangeColors('" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "MI" & GroupItem_Index.ToString + "', '" + Group_RollOver_FontColor + "', '" + Group_RollOver_BackgroundColor + "')")
                                .Attributes.Add("onmouseout", "vmcRestoreColors('" + Me.ID + "_vmcG" + PhysicalMenuItemCount.ToString + "MI" & GroupItem_Index.ToString + "', '" + Group_FontColor + "', '" + Group_BackgroundColor + "')")

                            End With
                            GroupTableCell.Controls.Add(GroupItem_HyperLink)


                            ' In VB, comparing a string with Nothing treats Nothing as "". So both
                            ' an unset and an empty icon URL skip the icon.
                            If Group_Icon_Url <> Nothing Then

                                'Add the Group Item Icon
                                Dim GroupPanelIconbtn As New Web.UI.WebControls.Image
                                With GroupPanelIconbtn

                                    .ImageUrl = Group_Icon_Url
                                    .ImageAlign = ImageAlign.Middle
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    ' The icon is shifted by the group item's offsets relative to
                                    ' where it would normally sit. For example, offsets 4 and -2
                                    ' give left:4px and top:-2px.
                                    .Style.Add(HtmlTextWriterStyle.Left, Group_OffSet_X.ToString + "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, Group_OffSet_Y.ToString + "px")
                                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")


                                End With
                                GroupItem_HyperLink.Controls.Add(GroupPanelIconbtn)

                            End If

                            ' Only Nothing selects the text label below. Any other value has
                            ' "~" resolved and is shown as an image inside the link.
                            If Group_Image_Url IsNot Nothing Then
                                Group_Image_Url = ResolveUrl(Group_Image_Url)
                                Dim GroupRollOverButton As New Web.UI.WebControls.Image
                                GroupRollOverButton.ImageUrl = Group_Image_Url
                                GroupRollOverButton.AlternateText = "image button"
                                GroupItem_HyperLink.Controls.Add(GroupRollOverButton)
                            Else
                                'No image - show the text
                                Dim GroupLink_Label As New Web.UI.WebControls.Label

                                With GroupLink_Label

                                    ' The caption is shifted by the same offsets as the icon, so
                                    ' the icon and the text move together.
                                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                    .Style.Add(HtmlTextWriterStyle.Left, Group_OffSet_X.ToString + "px")
                                    .Style.Add(HtmlTextWriterStyle.Top, Group_OffSet_Y.ToString + "px")
                                    .Text = GroupItemValue
                                    .Font.Bold = Group_FontBold

                                End With

                                GroupItem_HyperLink.Controls.Add(GroupLink_Label)

                            End If


                        Else
                            'Not A Link
                            'Add the Label for the item
                            Dim GroupLabel_Item As New Web.UI.WebControls.Label

                            With GroupLabel_Item

                                ' The group item's Name becomes the label's server ID, so it must
                                ' be a valid control ID and must not repeat within the naming
                                ' container.
                                .ID = GroupItemName
                                .Text = GroupItemValue
                                .Font.Bold = Group_FontBold
                                .CssClass = Group_Css

                                .Style.Add(HtmlTextWriterStyle.Position, "relative")
                                .Style.Add(HtmlTextWriterStyle.Left, Group_OffSet_X.ToString + "px")
                                .Style.Add(HtmlTextWriterStyle.Top, Group_OffSet_Y.ToString + "px")
                                ' Non-link group items show fixed colours only. No rollover
                                ' handlers are attached to them.
                                .Style.Add(HtmlTextWriterStyle.Color, Group_FontColor)
                                .Style.Add(HtmlTextWriterStyle.BackgroundColor, Group_BackgroundColor)

                            End With

                            GroupTableCell.Controls.Add(GroupLabel_Item)

                        End If

                        'Next Group Item
                    Next GroupItem_Index

                End If

                'Cycle back to the next menu item
            Next PhysicalMenuItemCount

        End If 'Enabled?

    End Sub


    '=============================================================================================================================================
    'The guts of this control - Render the base control - MenuItems[] and redline their physical javascript values to this control
    'Group items are available as sub classes, and are found in their corresponding MenuItem groupings

    Private Sub RenderDesignMode(ByVal writer As System.Web.UI.HtmlTextWriter)

        'Initially - Clear all design mode controls out of the view
        Controls.Clear()

        'Set the menu alignment property
        Dim Temp_MenuAlignment As String
        ' Same alignment mapping as in OnInit. Here the result is applied as text-align on the
        ' preview panel and table.
        Temp_MenuAlignment = Nothing
        Select Case Me.MenuAlignment
            Case vmc_MenuControl_142._MenuAlignment.Left
                Temp_MenuAlignment = "left"

            Case vmc_MenuControl_142._MenuAlignment.Center
                Temp_MenuAlignment = "center"

            Case vmc_MenuControl_142._MenuAlignment.Right
                Temp_MenuAlignment = "right"

            Case vmc_MenuControl_142._MenuAlignment.NotSet
                Temp_MenuAlignment = "center"

            Case Else
                Temp_MenuAlignment = "center"

        End Select

        'Set up base constants for the menu items
        Dim TempObject As MenuItem_CollectionEditor
        ' The preview reads the same collection as the live path, so both show the same items.
        TempObject = Me.Vertical_MenuItems

        'Do a base menu item count
        Dim MenuItem_Count As Integer
        MenuItem_Count = TempObject.GetCount

        'Do a base group count
        Dim MenuGroupItemCount As Integer
        MenuGroupItemCount = 0

        'Set up the menu Item basic variables
        Dim mi_Name As String = Nothing
        Dim mi_Value As String = Nothing
        Dim mi_MenuItem_IsHyperLink As Boolean = False
        Dim mi_MenuItem_Url As String = Nothing
        Dim mi_MenuItem_URL_Target As String = Nothing
        Dim mi_Css As String = Nothing
        Dim mi_FontBold As Boolean = False
        Dim mi_FontColor As String = Nothing
        Dim mi_BackgroundColor As String = Nothing
        Dim mi_MenuItem_OffSet_X As Integer = 0
        Dim mi_MenuItem_OffSet_Y As Integer = 0
        Dim mi_ShowUnderline As Boolean = False
        Dim mi_MenuItem_ItemHeight As Integer = 0
        Dim mi_MenuItem_ItemWidth As Integer = 0
        Dim mi_MenuItem_Icon_Url As String = Nothing
        Dim mi_MenuItem_Text_Alignment As String = Nothing
        Dim mi_MenuItem_Image_Url As String = Nothing
        Dim mi_MenuItem_RollOver_ImageUrl As String = Nothing
        Dim mi_MenuItem_RollOver_FontColor As String = Nothing
        Dim mi_MenuItem_RollOver_BackgroundColor As String = Nothing


        'Set up the base Group Panels based on these menu items
        Dim GroupItems As Group_CollectionEditor
        Dim GroupItemCount As Integer = 0
        Dim Group_PanelBackgroundColor As String = Nothing
        Dim Group_PanelIcon As String = Nothing
        Dim Group_PanelCellPadding As Integer = 0
        Dim Group_PanelCellSpacing As Integer = 0
        Dim Group_PanelHeight As Integer = 0
        Dim Group_PanelWidth As Integer = 0
        Dim Group_PanelOffSetX As Integer = 0
        Dim Group_PanelOffSetY As Integer = 0

        ' This literal is added to Controls, but only vmcShowMenu is written at the end, so the
        ' comment never reaches the output.
        Dim vmc_menu_container As New Web.UI.LiteralControl()
        vmc_menu_container.Text = "<!-- cyneVik Vertical Menu Navigation Control V1.4.01 for ASP.NET -->" + vbNewLine
        Controls.Add(vmc_menu_container)

        'Create the base Panel that houses the table
        Dim vmcShowMenu As New Web.UI.WebControls.Panel

        With vmcShowMenu
            .ID = Me.ID & "_panelVMC"
            .Visible = Me.Visible
            .Width = Me.Width
            ' The preview uses a fixed z-index of 999 and relative position instead of the ZIndex
            ' property.
            .Style.Add(HtmlTextWriterStyle.ZIndex, "999")
            .Style.Add(HtmlTextWriterStyle.Position, "relative")

            .Style.Add(HtmlTextWriterStyle.Width, Me.Width.ToString)
            .Style.Add(HtmlTextWriterStyle.TextAlign, Temp_MenuAlignment)
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
        End With
        Controls.Add(vmcShowMenu)

        'Create the table
        Dim table As New Web.UI.WebControls.Table

        'Set up the table
        With table
            ' The preview table takes the control's own border, colours, CSS class and tooltip so
            ' the design surface reflects them. The live path does not apply these.
            .CellPadding = 0
            .CellSpacing = 0
            .Width = Width
            .Style.Add(HtmlTextWriterStyle.TextAlign, Temp_MenuAlignment)
            'we are in the design view - so proccess text backcolor, border, etc and pint them on the box
            .BorderWidth = BorderWidth
            .BorderColor = BorderColor
            .BorderStyle = BorderStyle
            .BackColor = BackColor
            .CssClass = CssClass
            .ToolTip = ToolTip
        End With

        vmcShowMenu.Controls.Add(table)

        ' This is a reference test. The getter returns String.Empty itself when the property is
        ' unset, so an unset header skips this block.
        If (MenuHeaderImageURL IsNot String.Empty) Then
            Dim HeaderImageRow As New TableRow()

            table.Controls.Add(HeaderImageRow)

            Dim HeaderCell As New TableCell()

            ' The header cell spans two columns.
            HeaderCell.ColumnSpan = 2

            HeaderImageRow.Controls.Add(HeaderCell)

            Dim vmc_HeaderImage As Web.UI.WebControls.Image = New Web.UI.WebControls.Image()

            vmc_HeaderImage.ImageUrl = Me.MenuHeaderImageURL

            vmc_HeaderImage.ImageAlign = ImageAlign.Middle

            HeaderCell.Controls.Add(vmc_HeaderImage)

        End If

        Dim tbl_Row_MenuItem As Web.UI.WebControls.TableRow
        ' One outer row and cell hold the nested table that carries the item rows.
        tbl_Row_MenuItem = New Web.UI.WebControls.TableRow
        table.Controls.Add(tbl_Row_MenuItem)

        Dim tblCell As Web.UI.WebControls.TableCell

        tblCell = New Web.UI.WebControls.TableCell()

        With tblCell

            .Width = Width
            .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
            .VerticalAlign = Web.UI.WebControls.VerticalAlign.Top

        End With
        tbl_Row_MenuItem.Controls.Add(tblCell)

        Dim subtable As New WebControls.Table

        With subtable

            .Height = Height
            ' The nested table is 5 pixels narrower than the control, with a floor of 0. For
            ' example, a width of 200 gives 195, and an unset width gives 0.
            .Width = CInt(Math.Max(Width.Value - 5, 0))

            .CellPadding = 0
            .CellSpacing = 0

            If BackgroundImage_Url IsNot String.Empty Then

                'Add a background image to the spacer (i.e. tree graphic, etc.)
                BackgroundImage_Url = BackgroundImage_Url.Replace("~", "")

                ' The tilde is stripped by overwriting the property itself, so the stored value
                ' changes. For example, "~/img/tree.png" is stored back as "/img/tree.png".
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, BackgroundImage_Url)

                ' The background image is drawn once, anchored at the bottom of the nested table.
                .Style.Add("background-repeat", "no-repeat")
                .Style.Add("background-position", "bottom")
            End If

        End With

        tblCell.Controls.Add(subtable)

        ' Grab the 'Groups' data - if the is no menu item present, exit

        Dim nextRow As Web.UI.WebControls.TableRow

        'Base count for item
        Dim PhysicalMenuItemCount As Integer = 0
        ' Unlike OnInit, the preview has no placeholder for zero items. The nested table is simply
        ' left without rows.
        For PhysicalMenuItemCount = 0 To MenuItem_Count - 1

            'Grab the MenuItems
            mi_Name = TempObject(PhysicalMenuItemCount).Name
            mi_Value = TempObject(PhysicalMenuItemCount).Value
            mi_MenuItem_IsHyperLink = TempObject(PhysicalMenuItemCount).MenuItem_IsHyperLink
            mi_MenuItem_Url = TempObject(PhysicalMenuItemCount).MenuItem_Url
            mi_MenuItem_URL_Target = CStr(TempObject(PhysicalMenuItemCount).MenuItem_URL_Target)
            mi_Css = TempObject(PhysicalMenuItemCount).MenuItem_Css
            mi_FontBold = TempObject(PhysicalMenuItemCount).MenuItem_FontBold
            mi_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_FontColor
            mi_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_BackgroundColor
            mi_MenuItem_OffSet_X = TempObject(PhysicalMenuItemCount).MenuItem_OffSet_X
            mi_MenuItem_OffSet_Y = TempObject(PhysicalMenuItemCount).MenuItem_OffSet_Y
            mi_ShowUnderline = TempObject(PhysicalMenuItemCount).MenuItem_ShowUnderline
            mi_MenuItem_ItemHeight = TempObject(PhysicalMenuItemCount).MenuItem_ItemHeight
            mi_MenuItem_ItemWidth = TempObject(PhysicalMenuItemCount).MenuItem_ItemWidth
            mi_MenuItem_Icon_Url = TempObject(PhysicalMenuItemCount).MenuItem_Icon_Url
            mi_MenuItem_Text_Alignment = CStr(TempObject(PhysicalMenuItemCount).MenuItem_Text_Alignment)
            mi_MenuItem_Image_Url = TempObject(PhysicalMenuItemCount).MenuItem_Image_Url
            mi_MenuItem_RollOver_ImageUrl = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_ImageUrl
            mi_MenuItem_RollOver_FontColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_FontColor
            mi_MenuItem_RollOver_BackgroundColor = TempObject(PhysicalMenuItemCount).MenuItem_RollOver_BackgroundColor

            'REdefine target
            Dim UTarget As String = Nothing
            ' Same target mapping as the live path: 0 or 4 gives _self, 1 gives _blank, 2 gives
            ' _parent, 3 gives _search, 5 gives _top, and anything else gives _self.
            Select Case mi_MenuItem_URL_Target

                Case CStr(0)
                    UTarget = "_self"
                Case CStr(1)
                    UTarget = "_blank"
                Case CStr(2)
                    UTarget = "_parent"
                Case CStr(3)
                    UTarget = "_search"
                Case CStr(4)
                    UTarget = "_self"
                Case CStr(5)
                    UTarget = "_top"
                Case Else
                    UTarget = "_self"

            End Select

            Dim txtAlign As String = Nothing
            Select Case mi_MenuItem_Text_Alignment

                Case CStr(0)
                    txtAlign = "left"
                Case CStr(1)
                    txtAlign = "center"
                Case CStr(2)
                    txtAlign = "right"
                Case CStr(3)
                    txtAlign = "left"
                Case Else
                    txtAlign = "left"
            End Select

            'test the width of the menu item itself
            If CType(mi_MenuItem_ItemWidth, Double) >= Me.Width.Value Then
                ' An item as wide as the control or wider is clamped to 2 pixels less than the
                ' control. For example, with a control width of 200, an item width of 250 becomes
                ' 198.
                mi_MenuItem_ItemWidth = CInt(Math.Max(Me.Width.Value - 2, 0))
            End If

            'New menu item in the table
            nextRow = New Web.UI.WebControls.TableRow
            ' Each item gets its own row in the nested table, not in the outer table.
            subtable.Controls.Add(nextRow)

            'create a new table cell
            Dim menuCell_2 As New Web.UI.WebControls.TableCell()

            'Add in the menu title cell
            With menuCell_2
                .VerticalAlign = VerticalAlign.Middle
                .Height = mi_MenuItem_ItemHeight
                .Width = mi_MenuItem_ItemWidth
                ' The Height and Width properties use the item's size, but the inline style uses
                ' the whole control's Height and Width.
                .Style.Add(HtmlTextWriterStyle.Height, Height.ToString)
                .Style.Add(HtmlTextWriterStyle.Width, Width.ToString)
                .CssClass = mi_Css
                ' Here the padding styles are added even when the offsets are zero, which gives
                ' "0px".
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, mi_MenuItem_OffSet_X.ToString + "px")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, mi_MenuItem_OffSet_Y.ToString + "px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, txtAlign)

                'Menu Background Image
                If mi_MenuItem_Image_Url <> Nothing Then
                    ' The tilde is stripped before use. For example, "~/img/item.png" becomes
                    ' "/img/item.png".
                    mi_MenuItem_Image_Url = mi_MenuItem_Image_Url.Replace("~", "")
                    .Style.Add(HtmlTextWriterStyle.BackgroundImage, mi_MenuItem_Image_Url)
                End If

            End With

            'Grab the Menu Items "Group" Data! - Per menu item -
            GroupItems = TempObject(PhysicalMenuItemCount).GroupItems

            'Do a base group count
            GroupItemCount = GroupItems.GetCount

            'Grab the Group Item panel data
            Group_PanelHeight = TempObject(PhysicalMenuItemCount).Group_PanelHeight
            ' The group panel settings are read per item. In the preview, only the X and Y offsets
            ' and the panel icon are used below.
            Group_PanelWidth = TempObject(PhysicalMenuItemCount).Group_PanelWidth
            Group_PanelOffSetX = TempObject(PhysicalMenuItemCount).Group_PanelOffSetX
            Group_PanelOffSetY = TempObject(PhysicalMenuItemCount).Group_PanelOffSetY
            Group_PanelBackgroundColor = TempObject(PhysicalMenuItemCount).Group_PanelBackgroundColor
            Group_PanelIcon = TempObject(PhysicalMenuItemCount).Group_PanelIcon
            Group_PanelCellPadding = TempObject(PhysicalMenuItemCount).Group_PanelCellPadding
            Group_PanelCellSpacing = TempObject(PhysicalMenuItemCount).Group_PanelCellSpacing


            'BEGIN CREATING THE MENU ITEM
            nextRow.Controls.Add(menuCell_2)


            'ButtonStyle Three - hyperlink for each menu item
            If mi_MenuItem_IsHyperLink = True Then

                Dim vmc1Href As New Web.UI.WebControls.HyperLink()

                With vmc1Href

                    ' Preview ids use the "_vmc1I" and "_vmc1G" prefixes instead of the live
                    ' "_vmcI" and "_vmcG".
                    .Attributes.Add("id", Me.ID & "_vmc1I" & PhysicalMenuItemCount.ToString)
                    .Text = mi_Value
                    .NavigateUrl = mi_MenuItem_Url
                    .Font.Bold = mi_FontBold
                    .Font.Underline = mi_ShowUnderline
                    .Height = mi_MenuItem_ItemHeight
                    .Width = mi_MenuItem_ItemWidth
                    .CssClass = mi_Css
                    .Style.Add(HtmlTextWriterStyle.Color, mi_FontColor)
                    .Style.Add(HtmlTextWriterStyle.BackgroundColor, mi_BackgroundColor)
                    .Style.Add(HtmlTextWriterStyle.Visibility, "visible")

                    'If GroupItems.Count > 0 - Then assign the groups to this
                    If GroupItemCount > 0 Then
                        ' In the preview, the show call also receives the rollover colours, the
                        ' item width as quoted text, and the panel offsets as bare numbers. For
                        ' example, offsets 10 and -5 are passed as 10 and -5.
                        .Attributes.Add("onmouseover", "vmcShowGroupPanel('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmc1G" + PhysicalMenuItemCount.ToString + "', '" + mi_MenuItem_RollOver_FontColor + "', '" + mi_MenuItem_RollOver_BackgroundColor + "', '" + CStr(mi_MenuItem_ItemWidth) + "', " + CStr(Group_PanelOffSetX) + ", " + CStr(Group_PanelOffSetY) + "); vmcChangeColors('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + mi_MenuItem_RollOver_FontColor + "', '" + mi_MenuItem_RollOver_BackgroundColor + "');")
                        .Attributes.Add("onmouseout", "vmcHideGroupPanel('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + Me.ID + "_vmc1G" + PhysicalMenuItemCount.ToString + "', '" + mi_FontColor + "', '" + mi_BackgroundColor + "'); vmcRestoreColors('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + mi_FontColor + "', '" + mi_BackgroundColor + "');")
                    Else
                        .Attributes.Add("onmouseover", "vmcChangeColors('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + mi_MenuItem_RollOver_FontColor + "', '" + mi_MenuItem_RollOver_BackgroundColor + "')")
                        .Attributes.Add("onmouseout", "vmcRestoreColors('" + Me.ID + "_vmc1I" + PhysicalMenuItemCount.ToString + "', '" + mi_FontColor + "', '" + mi_BackgroundColor + "')")
                    End If

                End With

                'ADD HYPERLINK MENU ITEM
                menuCell_2.Controls.Add(vmc1Href)

                'Add a Blank spacer cell in between
                Dim spacercell As New Web.UI.WebControls.TableCell

                ' A fixed 12-pixel spacer cell follows the item cell in every preview row. The
                ' icons below are placed inside this spacer.
                With spacercell
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Width = 12
                End With
                nextRow.Controls.Add(spacercell)

                'If there is an icon url, then add an image to the left of this HyperLink
                If mi_MenuItem_Icon_Url <> Nothing Then

                    ' create and add an image
                    Dim img As New Web.UI.WebControls.Image()

                    With img

                        ' The item icon goes into the spacer cell, so it appears after the link.
                        .ImageUrl = mi_MenuItem_Icon_Url
                        .ImageAlign = ImageAlign.Middle
                        .Style.Add(HtmlTextWriterStyle.Left, mi_MenuItem_OffSet_X.ToString + "px")
                        .Style.Add(HtmlTextWriterStyle.Top, mi_MenuItem_OffSet_Y.ToString + "px")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")

                    End With

                    'NOW ADD IT TO OUR CELL
                    spacercell.Controls.Add(img)

                End If

                'Create a Sub Menu Image Pointer if there is a Group Panel Icon
                If Group_PanelIcon <> "" Then
                    ' A panel icon marks an item that has a sub-menu.
                    Dim vmcI1Img As New Web.UI.WebControls.Image

                    With vmcI1Img
                        .ImageAlign = ImageAlign.Middle
                        .Style.Add(HtmlTextWriterStyle.Position, "relative")
                        .Style.Add(HtmlTextWriterStyle.Top, mi_MenuItem_OffSet_Y.ToString + "px")
                        .ImageUrl = Group_PanelIcon
                    End With
                    spacercell.Controls.Add(vmcI1Img)

                    'decrement the width of the cell
                    menuCell_2.Width = Math.Max(mi_MenuItem_ItemWidth - 12, 0)

                End If

            Else
                'ButtonStyle Two - Label for each menu item
                Dim labelItem As New Web.UI.WebControls.Label

                With labelItem
                    ' The item Name becomes the label's server ID, so names should be valid IDs
                    ' and should not repeat.
                    .ID = mi_Name
                    .Text = mi_Value
                    .CssClass = mi_Css
                    .Font.Bold = mi_FontBold

                    .Height = mi_MenuItem_ItemHeight
                    .Width = mi_MenuItem_ItemWidth

                    .Style.Add(HtmlTextWriterStyle.Position, "relative")
                    .Style.Add(HtmlTextWriterStyle.Left, mi_MenuItem_OffSet_X.ToString + "px")
                    .Style.Add(HtmlTextWriterStyle.Top, mi_MenuItem_OffSet_Y.ToString + "px")

                End With

                menuCell_2.Controls.Add(labelItem)

                'Add a Blank spacer cell in between
                Dim spacercell As New Web.UI.WebControls.TableCell

                With spacercell
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                    .Width = 12
                End With

                ' Non-link rows also get the 12-pixel spacer, so every row has two cells.
                nextRow.Controls.Add(spacercell)

            End If

        Next PhysicalMenuItemCount

        'Render the Item to the page
        vmcShowMenu.RenderControl(writer)

    End Sub

    'End of DesignMode Rendering of Control
    '=============================================================================================================================================

    '=============================================================================================================================================
    'Properties Security and Collections and Designer Go Here
    '-----------------------------------------------------------------------------------------------------------------------

    'Sets the layer level of the menu
    <Bindable(True), _
        Category("Appearance"), _
        Localizable(True), _
        RefreshProperties(RefreshProperties.Repaint), _
        Description("Adjust the layer level the menu sits on"), _
        DefaultValue("999")> _
    Public Property ZIndex() As String
        Get
            ' An unset value reads as String.Empty. The DefaultValue of "999" only guides the
            ' designer and is never returned at run time.
            Dim s As String = CStr(ViewState("ZIndex"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get

        Set(ByVal Value As String)
            ViewState("ZIndex") = Value
        End Set
    End Property
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Enum _MenuAlignment As Integer
        ''' <summary>
        ''' These numbers are what the getter yields. A missing ViewState entry becomes 0, which is
        ''' Left.
        ''' </summary>
        Left = 0
        Center = 1
        Right = 2
        NotSet = 3
    End Enum
    '------------------------------------------------------------------------------------------------------------------------------
    'Set the alignment for the Nav Control Menu Object
    <Bindable(True), _
    Category("Appearance"), _
    Localizable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left"), _
    DefaultValue("")> _
    Public Property MenuAlignment() As vmc_MenuControl_142._MenuAlignment
        Get

            ' A missing entry casts Nothing to 0, so an unset alignment reads as Left, not NotSet.
            Return CType(ViewState("MenuAlignment"), _MenuAlignment)

        End Get

        Set(ByVal val As _MenuAlignment)

            ViewState("MenuAlignment") = val

        End Set

    End Property

    '------------------------------------------------------------------------------------------------------------------------------
    'Set the header image shown on top of the Nav Control Menu Object

    <Browsable(True), _
    Bindable(True), _
   Category("Appearance"), _
    Localizable(True), _
    DefaultValue(""), _
   RefreshProperties(RefreshProperties.Repaint), _
   Description("Select the Path to your Menu Header Image File, that is displayed on top of the Menu Navigation Control. If left blank, no image will appear"), _
    Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(Drawing.Design.UITypeEditor))> _
    Public Property MenuHeaderImageURL() As String
        Get
            ' An unset value reads as String.Empty, which both the live header test and the
            ' preview header test treat as no header.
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

    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    'PROPERTIES - THIS IS REQUIRED TO PLACE THE CSS FILE IN THE PROPER PLACE IN THE HEAD TAG AND THIS PROPERTY WILL ALSO LET US MAINTAIN BROWSER COMPATIBILITY OF THE CONTROL
    'Grab the CSS TEMPLATE FILE

    <Browsable(True), _
     Bindable(True), _
     Category("Appearance"), _
     Localizable(True), _
     Description("Select the path to a Seperate CSS StyleSheet file, that your MenuItems will inherit. This StyleSheet will be loaded at run time, and automatically added to your WebForm Header tag"), _
     DefaultValue(""), _
     Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(Drawing.Design.UITypeEditor)), _
     RefreshProperties(RefreshProperties.Repaint)> _
    Public Property CssStyleSheet_Url() As String
        Get
            ' OnInit copies this value into the head link's href, and an unset value gives an
            ' empty href.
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

    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    'PROPERTIES - This is required for us to add a background image for the entire menu box - i.e. for a Tree Root etc.

    <Browsable(True), _
     Bindable(True), _
     Category("Appearance"), _
     Localizable(True), _
     Description("Select the path to a Background Image file, that your Menu Container will inherit."), _
     DefaultValue(""), _
     Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(Drawing.Design.UITypeEditor)), _
     RefreshProperties(RefreshProperties.Repaint)> _
    Public Property BackgroundImage_Url() As String
        Get
            ' Only the design preview uses this value, and the preview writes a tilde-stripped
            ' copy back into this property.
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

    ''---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    'Menu Items=====================================================================================================================================================

    <Category("Menu Programming"), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
        Description("Enter and program your menu items here, to be displayed by the menu control"), _
        PersistenceMode(PersistenceMode.InnerProperty), _
        Bindable(True), _
        RefreshProperties(RefreshProperties.Repaint)> _
    Public ReadOnly Property Vertical_MenuItems() As MenuItem_CollectionEditor
        Get
            ' The same instance is always returned. The collection is not kept in ViewState, so
            ' its contents come from the markup parsed on each request.
            Return _MenuItems
        End Get

    End Property

    '----------------------------------------------------------------------------------------------------------------
End Class
