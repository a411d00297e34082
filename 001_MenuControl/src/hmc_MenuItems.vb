' Describes one top-level menu entry as a set of designer-editable settings: its text and value,
' button style, link behavior, colors, offsets, sizes, images, and the look of the panel that
' holds its child items. Each property is a plain get/set over a private field, with no validation
' and no side effects, so setting one value never changes another. The attributes from
' System.ComponentModel and System.Web.UI control how a visual designer groups, edits and persists
' each setting. The child items sit in a separate collection object that is created with the
' instance and exposed read-only, so callers add to that object rather than replace it.
Imports System.ComponentModel
Imports System.Web.UI

''' <summary>
''' Instances are what hmc_MenuItem_CollectionEditor stores, and its Item getters cast list entries
''' back to this type.
''' </summary>
Public Class hmc_MenuItems


    ''' <summary>
    ''' Created by the field initializer as soon as an instance is built. Horizontal_GroupItems
    ''' returns this same object on every read, so child items added through it stay attached to
    ''' this parent.
    ''' </summary>
    Private hmc_GroupMenuItems As New Group_CollectionEditor

    ''' <summary>
    ''' Backing fields start at their type defaults: Nothing for strings, False for Booleans and
    ''' zero for integers. An item whose name, color or URL was never set therefore reports Nothing,
    ''' not an empty string.
    ''' </summary>
    Private _MenuItem_Name As String
    Private _MenuItem_Value As String
    ''' <summary>
    ''' Until it is assigned, this holds zero, which is TextButton, the first member of
    ''' _MenuItem_ButtonType.
    ''' </summary>
    Private _MenuItem_ButtonStyle As _MenuItem_ButtonType
    Private _MenuItem_IsHyperLink As Boolean
    Private _MenuItem_Url As String
    Private _MenuItem_Url_Target As String
    Private _MenuItem_Css As String
    ''' <summary>
    ''' Booleans here cannot separate "never set" from an explicit False, because both read back as
    ''' False.
    ''' </summary>
    Private _MenuItem_FontBold As Boolean
    Private _MenuItem_FontColor As String
    Private _MenuItem_BackgroundColor As String
    ''' <summary>
    ''' Signed and unchecked: values such as -3 and 3 are both stored and returned unchanged.
    ''' </summary>
    Private _MenuItem_OffSet_X As Integer
    Private _MenuItem_OffSet_Y As Integer
    Private _MenuItem_ShowUnderline As Boolean
    ''' <summary>
    ''' Holds the value of MenuItem_ItemHeight, whose property name differs from this field's name;
    ''' the same naming applies to _MenuItem_Width and MenuItem_ItemWidth.
    ''' </summary>
    Private _MenuItem_Height As Integer
    Private _MenuItem_Width As Integer
    Private _MenuItem_Icon_Url As String
    ''' <summary>
    ''' Declared as Object, so MenuItem_Text_Alignment boxes the enum on set. Until it is set, this
    ''' holds Nothing, which the getter converts to the enum's zero member, Left, not NotSet.
    ''' </summary>
    Private _MenuItem_Text_Alignment As Object
    Private _MenuItem_ImageUrl As String
    Private _MenuItem_RollOver_ImageUrl As String
    Private _MenuItem_RollOver_BackgroundColor As String
    Private _MenuItem_RollOver_FontColor As String
    ''' <summary>
    ''' The Group_ fields back the properties in the MenuItems_Group category next to
    ''' Horizontal_GroupItems. Each is zero or Nothing until assigned.
    ''' </summary>
    Private _Group_PanelHeight As Integer
    Private _Group_PanelWidth As Integer
    Private _Group_PanelOffSetX As Integer
    Private _Group_PanelOffSetY As Integer
    Private _Group_PanelIcon As String
    Private _Group_PanelCss As String
    Private _Group_PanelBackgroundColor As String
    Private _Group_PanelCellSpacing As Integer
    Private _Group_PanelCellPadding As Integer

    ''' <summary>
    ''' Members number up from zero in declaration order: TextButton 0, TextButton_RollOver 1,
    ''' ImageButton 2, RollOver_ImageButton 3. Reordering them changes what any stored or persisted
    ''' number means.
    ''' </summary>
    Public Enum _MenuItem_ButtonType
        TextButton
        TextButton_RollOver
        ImageButton
        RollOver_ImageButton
    End Enum

    ''' <summary>
    ''' NotSet is declared last, with value 3, so it is not the default. An alignment that was never
    ''' assigned reads back as Left, value 0.
    ''' </summary>
    Public Enum _MenuItem_TextAlignment
        Left
        Center
        Right
        NotSet
    End Enum

    ''' <summary>
    ''' Apart from None, the member names match HTML link target keywords such as _blank, _self and
    ''' _top. None is value 0, the default for this enum.
    ''' </summary>
    Public Enum _MenuItem_URLTarget
        None
        _blank
        _parent
        _search
        _self
        _top
    End Enum


    ''' <summary>
    ''' NotifyParentProperty(True) tells the designer that editing this value also changes the
    ''' owning object. RefreshProperties.Repaint makes the property grid redraw after each change.
    ''' The same pair recurs on most properties below.
    ''' </summary>
    <Category("MenuItems"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), _
        Description("Name of Menu Item")> Public Property Name() As String
        Get
            Return _MenuItem_Name
        End Get
        Set(ByVal value As String)
            _MenuItem_Name = value
        End Set
    End Property

    <Category("MenuItems"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), _
        Description("Value of Menu Item")> Public Property Value() As String
        Get
            Return _MenuItem_Value
        End Get
        Set(ByVal value As String)
            _MenuItem_Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's numeric value. Bindable and Localizable mark it for data binding and
    ''' resource localization in the designer's property grid.
    ''' </summary>
    <Category("MenuItems"), RefreshProperties(RefreshProperties.Repaint), Bindable(True), Localizable(True), _
                      DefaultValue(""), Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left")> _
          Public Property ButtonStyle() As _MenuItem_ButtonType
        Get
            Return _MenuItem_ButtonStyle
        End Get
        Set(ByVal value As _MenuItem_ButtonType)
            _MenuItem_ButtonStyle = value
        End Set
    End Property

    ''' <summary>
    ''' The Editor attribute opens the ASP.NET URL picker from System.Web.UI.Design in the property
    ''' grid. The text it returns is stored as-is, with no check that it resolves.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
         RefreshProperties(RefreshProperties.Repaint), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         Description("MenuItem Hyperlink Url")> _
         Public Property MenuItem_Url() As String
        Get
            Return _MenuItem_Url
        End Get
        Set(ByVal value As String)
            _MenuItem_Url = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag. Nothing in this class ties it to MenuItem_Url, so a URL can be set
    ''' while this stays False, and the reverse.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
         RefreshProperties(RefreshProperties.Repaint), Description("Select True if this is a Hyperlink, False is this is a label or seperator")> _
         Public Property MenuItem_IsHyperLink() As Boolean
        Get
            Return _MenuItem_IsHyperLink
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_IsHyperLink = value
        End Set
    End Property


    ''' <summary>
    ''' The class name is kept as raw text. No check is made that it exists in any style sheet, and
    ''' Nothing is returned if it was never set.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Assign a Css Value to the MenuItem")> _
       Public Property MenuItem_Css() As String
        Get
            Return _MenuItem_Css
        End Get
        Set(ByVal value As String)
            _MenuItem_Css = value
        End Set
    End Property


    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Override the default attribute of the font-weight")> _
           Public Property MenuItem_FontBold() As Boolean
        Get
            Return _MenuItem_FontBold
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_FontBold = value
        End Set
    End Property

    ''' <summary>
    ''' Colors are plain strings with no parsing, so any text such as "#FF0000" or "red" is kept
    ''' exactly as given, including invalid values.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
                RefreshProperties(RefreshProperties.Repaint), Description("Override the default attribute of the font-color")> _
     Public Property MenuItem_FontColor() As String
        Get
            Return _MenuItem_FontColor
        End Get
        Set(ByVal value As String)
            _MenuItem_FontColor = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), Description("Override the default attribute of the MenuItem Background Color")> _
    Public Property MenuItem_BackgroundColor() As String
        Get
            Return _MenuItem_BackgroundColor
        End Get
        Set(ByVal value As String)
            _MenuItem_BackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Same signed integer handling as the Y offset below. Zero is both the default and what an
    ''' item with no horizontal adjustment holds.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Adjust the MenuItem Text left or right")> _
   Public Property MenuItem_OffSet_X() As Integer
        Get
            Return _MenuItem_OffSet_X
        End Get
        Set(ByVal value As Integer)
            _MenuItem_OffSet_X = value

        End Set
    End Property

    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Adjust the MenuItem Text up or down")> _
        Public Property MenuItem_OffSet_Y() As Integer
        Get
            Return _MenuItem_OffSet_Y
        End Get
        Set(ByVal value As Integer)
            _MenuItem_OffSet_Y = value
        End Set
    End Property

    ''' <summary>
    ''' Zero until set, and no range is enforced, so a negative or zero height is stored unchanged.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Description("Set the Height in pixels for this MenuItem")> _
        Public Property MenuItem_ItemHeight() As Integer
        Get
            Return _MenuItem_Height
        End Get
        Set(ByVal value As Integer)
            _MenuItem_Height = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Description("Set the Width in Pixels for this MenuItem")> _
        Public Property MenuItem_ItemWidth() As Integer
        Get
            Return _MenuItem_Width
        End Get
        Set(ByVal value As Integer)
            _MenuItem_Width = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
     RefreshProperties(RefreshProperties.Repaint), Description("Override the default attribute of this MenuItem by setting the Underline")> _
     Public Property MenuItem_ShowUnderline() As Boolean
        Get
            Return _MenuItem_ShowUnderline
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_ShowUnderline = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same URL picker as MenuItem_Url. The path is stored as text and is not resolved or
    ''' checked here.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        Description("Place an Icon Image to the left of the MenuItem text")> _
    Public Property MenuItem_Icon_Url() As String
        Get
            Return _MenuItem_Icon_Url
        End Get
        Set(ByVal value As String)
            _MenuItem_Icon_Url = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes go through the Object field. The setter boxes the enum, and the getter
    ''' converts it back, so a value of Right (2) set here reads back as Right.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Bindable(True), Description("Set the horizontal alignment of the text for this MenuItem")> _
        Public Property MenuItem_Text_Alignment() As _MenuItem_TextAlignment
        Get
            Return _MenuItem_Text_Alignment
        End Get
        Set(ByVal value As _MenuItem_TextAlignment)
            _MenuItem_Text_Alignment = value
        End Set
    End Property

    ''' <summary>
    ''' A second color string kept independent of MenuItem_FontColor. Neither value falls back to
    ''' the other when one is left as Nothing.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
      RefreshProperties(RefreshProperties.Repaint), Bindable(True), Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text")> _
      Public Property MenuItem_RollOver_FontColor() As String
        Get
            Return _MenuItem_RollOver_FontColor
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_FontColor = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), Bindable(True), Description("Set the target of the URL, such as self, or new browser session")> _
       Public Property MenuItem_URL_Target() As _MenuItem_URLTarget
        Get
            Return _MenuItem_Url_Target
        End Get
        Set(ByVal value As _MenuItem_URLTarget)
            _MenuItem_Url_Target = value
        End Set
    End Property


    ''' <summary>
    ''' Setting an image URL does not change ButtonStyle. The two fields are independent, so an item
    ''' can hold an image URL while its style is still TextButton.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
       Description("Use a Image instead of text for this MenuItem")> Public Property MenuItem_Image_Url() As String
        Get
            Return _MenuItem_ImageUrl
        End Get
        Set(ByVal value As String)
            _MenuItem_ImageUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from MenuItem_Image_Url. Either can be set without the other, and each
    ''' stays Nothing until assigned.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text")> _
     Public Property MenuItem_RollOver_ImageUrl() As String
        Get
            Return _MenuItem_RollOver_ImageUrl
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_ImageUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other rollover color, this is raw text with no link to MenuItem_BackgroundColor.
    ''' </summary>
    <Category("MenuItems_Behavior"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), Bindable(True), Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text")> _
    Public Property MenuItem_RollOver_BackgroundColor() As String
        Get
            Return _MenuItem_RollOver_BackgroundColor
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_BackgroundColor = value
        End Set
    End Property


    ''' <summary>
    ''' Has no setter. PersistenceMode.InnerProperty writes the collection as nested markup inside
    ''' this item's tag, and DesignerSerializationVisibility.Visible makes the designer serialize
    ''' its contents. Loaded entries are therefore added to the object created by the field
    ''' initializer rather than assigned as a new one.
    ''' </summary>
    <Category("MenuItems_Group"), _
        RefreshProperties(RefreshProperties.Repaint), Bindable(True), Description("Enter and program your menu items here, to be displayed by the menu control"), _
       DefaultValue(""), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), PersistenceMode(PersistenceMode.InnerProperty)> _
     Public ReadOnly Property Horizontal_GroupItems() As Group_CollectionEditor
        Get
            Return hmc_GroupMenuItems
        End Get
    End Property

    ''' <summary>
    ''' Panel width and height are plain integers, zero until assigned, with no minimum enforced.
    ''' </summary>
    <Category("MenuItems_Group"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Description("Set the Width in Pixels for the DropDown Menu Panel")> _
        Public Property Group_PanelWidth() As Integer
        Get
            Return _Group_PanelWidth
        End Get
        Set(ByVal value As Integer)
            _Group_PanelWidth = value
        End Set
    End Property

    <Category("MenuItems_Group"), NotifyParentProperty(True), _
      RefreshProperties(RefreshProperties.Repaint), Description("Set the Height in Pixels for the DropDown Menu Panel")> _
      Public Property Group_PanelHeight() As Integer
        Get
            Return _Group_PanelHeight
        End Get
        Set(ByVal value As Integer)
            _Group_PanelHeight = value
        End Set
    End Property


    ''' <summary>
    ''' Panel offsets behave like the item offsets: signed, unchecked, and zero by default.
    ''' </summary>
    <Category("MenuItems_Group"), NotifyParentProperty(True), _
         RefreshProperties(RefreshProperties.Repaint), Description("Set the Horizontal OffSet in Pixels for the DropDown Menu Panel")> _
         Public Property Group_PanelOffSetX() As Integer
        Get
            Return _Group_PanelOffSetX
        End Get
        Set(ByVal value As Integer)
            _Group_PanelOffSetX = value
        End Set
    End Property

    <Category("MenuItems_Group"), NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), Description("Set the Vertical OffSet in Pixels for the DropDown Menu Panel")> _
        Public Property Group_PanelOffSetY() As Integer
        Get
            Return _Group_PanelOffSetY
        End Get
        Set(ByVal value As Integer)
            _Group_PanelOffSetY = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the URL picker like the other image properties. The chosen path is kept as text.
    ''' </summary>
    <Category("MenuItems_Group"), NotifyParentProperty(True), _
         RefreshProperties(RefreshProperties.Repaint), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         Description("Set an Icon Showing Group Items are Present in the Main MenuItem")> _
 Public Property Group_PanelIcon() As String
        Get
            Return _Group_PanelIcon
        End Get
        Set(ByVal value As String)
            _Group_PanelIcon = value
        End Set
    End Property

    <Category("MenuItems_Group"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Set an Icon Showing Group Items are Present in the Main MenuItem")> _
        Public Property Group_PanelCss() As String
        Get
            Return _Group_PanelCss
        End Get
        Set(ByVal value As String)
            _Group_PanelCss = value
        End Set
    End Property

    ''' <summary>
    ''' Another unparsed color string, stored as given and Nothing until assigned.
    ''' </summary>
    <Category("MenuItems_Group"), NotifyParentProperty(True), _
      RefreshProperties(RefreshProperties.Repaint), Description("Set an background color or the Group MenuItem extension panel")> _
       Public Property Group_PanelBackgroundColor As String
        Get
            Return _Group_PanelBackgroundColor
        End Get
        Set(ByVal value As String)
            _Group_PanelBackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' CellPadding and CellSpacing are stored independently as integers. Both read zero unless set,
    ''' and negative values are not rejected.
    ''' </summary>
    <Category("MenuItems_Group"), NotifyParentProperty(True), _
      RefreshProperties(RefreshProperties.Repaint), Description("Set the MenuItem CellPadding for this MenuItem")> _
      Public Property Group_PanelCellPadding() As Integer
        Get
            Return _Group_PanelCellPadding
        End Get
        Set(ByVal value As Integer)
            _Group_PanelCellPadding = value
        End Set
    End Property

    <Category("MenuItems_Group"), NotifyParentProperty(True), _
       RefreshProperties(RefreshProperties.Repaint), Description("Set the MenuItem CellSpacing for this MenuItem")> _
       Public Property Group_PanelCellSpacing() As Integer
        Get
            Return _Group_PanelCellSpacing
        End Get
        Set(ByVal value As Integer)
            _Group_PanelCellSpacing = value
        End Set
    End Property

End Class
