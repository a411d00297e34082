' Describes one navigation menu entry as a set of designer-editable properties, and keeps an
' ordered list of such entries. MenuItems stores text, link, styling, roll-over and drop-down
' panel settings, each in a private field that its property reads and writes unchanged. Each item
' also owns a child collection for its drop-down group. MenuItem_CollectionEditor wraps
' CollectionBase's untyped List and casts on the way out so callers get MenuItems back. The item
' properties do no checking and no cross-field logic, so whatever renders the menu must interpret
' the values.
Imports System.ComponentModel
Imports System.Web.UI

''' <summary>
''' Most properties share one set of designer attributes: Category groups them in the property grid,
''' RefreshProperties.Repaint redraws the grid after an edit, and NotifyParentProperty reports the
''' change to the owning control; the accessors themselves only copy the backing field.
''' </summary>
Public Class MenuItems
    
    ''' <summary>
    ''' Member values are given explicitly, so a stored number keeps meaning the same alignment even
    ''' if the members are reordered.
    ''' </summary>
    Enum _MenuItem_TextAlignment
        Left = 0
        Center = 1
        Right = 2
        NotSet = 3
    End Enum

    ''' <summary>
    ''' Four button kinds: plain text, text with roll-over, image, and image with roll-over; the
    ''' roll-over kinds pair with the RollOver colour and image properties further down.
    ''' </summary>
    Enum _MenuItem_ButtonType
        TextButton = 0
        TextButton_RollOver = 1
        ImageButton = 2
        RollOver_ImageButton = 3
    End Enum

    ''' <summary>
    ''' Names follow the HTML link target keywords with their leading underscore; None is 0, the
    ''' value an unset variable of this type holds.
    ''' </summary>
    Enum _MenuItem_URLTarget
        None = 0
        _blank = 1
        _parent = 2
        _search = 3
        _self = 4
        _top = 5
    End Enum

    ''' <summary>
    ''' Name is described as needing to be unique among items, but this class never compares it with
    ''' other items.
    ''' </summary>
    Private _MenuItem_Name As String
    Private _MenuItem_Value As String
    Private _MenuItem_ButtonStyle As _MenuItem_ButtonType
    Private _MenuItem_Url As String
    Private _MenuItem_IsHyperLink As Boolean

    Private _MenuItem_Css As String
    Private _MenuItem_FontBold As Boolean
    Private _MenuItem_FontColor As String
    Private _MenuItem_BackgroundColor As String

    ''' <summary>
    ''' Integer fields start at 0 until set, so offsets and sizes default to zero.
    ''' </summary>
    Private _MenuItem_OffSet_X As Integer
    Private _MenuItem_OffSet_Y As Integer
    Private _MenuItem_ShowUnderline As Boolean
    Private _MenuItem_Height As Integer
    Private _MenuItem_Width As Integer

    Private _MenuItem_Icon_Url As String
    ''' <summary>
    ''' Declared without a type, so this field is Object and keeps whatever the alignment setter
    ''' assigns.
    ''' </summary>
    Private _MenuItem_Text_Alignment
    ''' <summary>
    ''' Held as a String although its property exposes _MenuItem_URLTarget, so every set and get
    ''' converts between the enum and text.
    ''' </summary>
    Private _MenuItem_Url_Target As String

    Private _MenuItem_ImageUrl As String
    Private _MenuItem_RollOver_ImageUrl As String
    Private _MenuItem_RollOver_BackgroundColor As String
    Private _MenuItem_RollOver_FontColor As String

    ''' <summary>
    ''' Settings for the drop-down panel that shows this item's GroupItems.
    ''' </summary>
    Private _Group_PanelHeight As Integer
    Private _Group_PanelWidth As Integer
    Private _Group_PanelOffSetX As Integer
    Private _Group_PanelOffSetY As Integer
    Private _Group_PanelIcon As String
    Private _Group_PanelCss As String
    ''' <summary>
    ''' Declared without a type, so it is an Object field even though its property reads and writes
    ''' String.
    ''' </summary>
    Private _Group_PanelBackgroundColor
    Private _Group_PanelCellSpacing As Integer
    Private _Group_PanelCellPadding As Integer
    ''' <summary>
    ''' Created along with the item, so GroupItems is never Nothing and no two items share a child
    ''' collection.
    ''' </summary>
    Private _GroupMenuItems As New Group_CollectionEditor

    <Category("MenuItems"), RefreshProperties(RefreshProperties.Repaint), Description("Assign the Name of your MenuItem, must be unique"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Name() As String
        Get
            Return _MenuItem_Name
        End Get
        Set(ByVal value As String)
            _MenuItem_Name = value
        End Set
    End Property

    <Category("MenuItems"), RefreshProperties(RefreshProperties.Repaint), Description("Assign the Text value for your Label or Hyperlink"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Value() As String
        Get
            Return _MenuItem_Value
        End Get
        Set(ByVal value As String)
            _MenuItem_Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours this property has DefaultValue("") and no NotifyParentProperty, so
    ''' designer changes to it are not reported to the parent.
    ''' </summary>
    <Category("MenuItems"), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint), Localizable(True), Description("Select left, center, right to select the orientation of your Navigation Menu - Default is left"), Bindable(True)> _
    Public Property ButtonStyle() As _MenuItem_ButtonType
        Get
            ' The enum is turned into a string by CStr, and the return then converts that string
            ' back to _MenuItem_ButtonType.
            Return CStr(_MenuItem_ButtonStyle)
        End Get
        Set(ByVal ButtonStyle As _MenuItem_ButtonType)
            _MenuItem_ButtonStyle = ButtonStyle
        End Set
    End Property

    ''' <summary>
    ''' The UrlEditor attribute gives this property a URL picker in the designer; the value is still
    ''' stored as plain text.
    ''' </summary>
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Select the destination Url of your Hyperlink"), Bindable(True), NotifyParentProperty(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MenuItem_Url() As String
        Get
            Return _MenuItem_Url
        End Get
        Set(ByVal value As String)
            _MenuItem_Url = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is only stored here; choosing between link, label and separator happens wherever
    ''' the item is rendered.
    ''' </summary>
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Select True if this MenuItem is a link, or False if it's a Seperator or Label"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_IsHyperLink() As Boolean
        Get
            Return _MenuItem_IsHyperLink
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_IsHyperLink = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Assign a Css value to your MenuItem"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_Css() As String
        Get
            Return _MenuItem_Css
        End Get
        Set(ByVal value As String)
            _MenuItem_Css = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Override the default value of your font weight"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_FontBold() As Boolean
        Get
            Return _MenuItem_FontBold
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_FontBold = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Override the default color of your text"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_FontColor() As String
        Get
            Return _MenuItem_FontColor
        End Get
        Set(ByVal value As String)
            _MenuItem_FontColor = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Override the default color of your text"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_BackgroundColor() As String
        Get
            Return _MenuItem_BackgroundColor
        End Get
        Set(ByVal value As String)
            _MenuItem_BackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer, positive or negative, is stored as given.
    ''' </summary>
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Adjust your text left or right"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_OffSet_X() As Integer
        Get
            Return _MenuItem_OffSet_X
        End Get
        Set(ByVal value As Integer)
            _MenuItem_OffSet_X = value
        End Set
    End Property
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Adjust your MenuItem text up or down"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_OffSet_Y() As Integer
        Get
            Return _MenuItem_OffSet_Y
        End Get
        Set(ByVal value As Integer)
            _MenuItem_OffSet_Y = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Use the underline attribute for your hyperlink text description"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_ShowUnderline() As Boolean
        Get
            Return _MenuItem_ShowUnderline
        End Get
        Set(ByVal value As Boolean)
            _MenuItem_ShowUnderline = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a bare Integer with no unit attached; 0 is the value when nothing is set.
    ''' </summary>
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Set the Height of the MenuItem"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_ItemHeight() As Integer
        Get
            Return _MenuItem_Height
        End Get
        Set(ByVal value As Integer)
            _MenuItem_Height = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Set the width of the MenuItem"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_ItemWidth() As Integer
        Get
            Return _MenuItem_Width
        End Get
        Set(ByVal value As Integer)
            _MenuItem_Width = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Place an Icon Image to the left of the MenuItem text"), Bindable(True), NotifyParentProperty(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MenuItem_Icon_Url() As String
        Get
            Return _MenuItem_Icon_Url
        End Get
        Set(ByVal value As String)
            _MenuItem_Icon_Url = value
        End Set
    End Property
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Set the horizontal alignment of the text for this MenuItem"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_Text_Alignment() As _MenuItem_TextAlignment
        Get
            ' The Object field is passed through CStr, and the result is converted back to
            ' _MenuItem_TextAlignment on return.
            Return CStr(_MenuItem_Text_Alignment)
        End Get
        Set(ByVal value As _MenuItem_TextAlignment)
            _MenuItem_Text_Alignment = value
        End Set
    End Property
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Set the target of the URL, such as self, or new browser session"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_URL_Target() As _MenuItem_URLTarget
        Get
            ' The String field is converted implicitly back to the enum when it is returned.
            Return _MenuItem_Url_Target
        End Get
        Set(ByVal value As _MenuItem_URLTarget)
            ' Assigning the enum to the String field stores it in text form.
            _MenuItem_Url_Target = value
        End Set
    End Property
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Use a Image instead of text for this MenuItem"), Bindable(True), NotifyParentProperty(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MenuItem_Image_Url() As String
        Get
            Return _MenuItem_ImageUrl
        End Get
        Set(ByVal value As String)
            _MenuItem_ImageUrl = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text"), Bindable(True), NotifyParentProperty(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MenuItem_RollOver_ImageUrl() As String
        Get
            Return _MenuItem_RollOver_ImageUrl
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_ImageUrl = value
        End Set
    End Property

    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_RollOver_FontColor() As String
        Get
            Return _MenuItem_RollOver_FontColor
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_FontColor = value
        End Set
    End Property
    <Category("MenuItems_Behavior"), RefreshProperties(RefreshProperties.Repaint), Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text"), Bindable(True), NotifyParentProperty(True)> _
    Public Property MenuItem_RollOver_BackgroundColor() As String
        Get
            Return _MenuItem_RollOver_BackgroundColor
        End Get
        Set(ByVal value As String)
            _MenuItem_RollOver_BackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only so markup and the designer fill the collection the item already owns instead of
    ''' replacing it; InnerProperty persistence writes it as nested markup inside the item's tag.
    ''' </summary>
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Enter and program your child menu items here, to be displayed by the menu control"), Bindable(True), PersistenceModeAttribute(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public ReadOnly Property GroupItems() As Group_CollectionEditor
        Get
            Return _GroupMenuItems
        End Get
    End Property

    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the Width in Pixels for the DropDown Menu Panel"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Group_PanelWidth() As Integer
        Get
            Return _Group_PanelWidth
        End Get
        Set(ByVal value As Integer)
            _Group_PanelWidth = value
        End Set
    End Property
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the Height in Pixels for the DropDown Menu Panel"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Group_PanelHeight() As Integer
        Get
            Return _Group_PanelHeight
        End Get
        Set(ByVal value As Integer)
            _Group_PanelHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Can be negative to shift the panel the other way; stored unchanged.
    ''' </summary>
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the Horizontal OffSet in Pixels for the DropDown Menu Panel (+ or - ) value"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Group_PanelOffSetX() As Integer
        Get
            Return _Group_PanelOffSetX
        End Get
        Set(ByVal value As Integer)
            _Group_PanelOffSetX = value
        End Set
    End Property
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the Vertical OffSet in Pixels for the DropDown Menu Panel (+ or - ) value"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Group_PanelOffSetY() As Integer
        Get
            Return _Group_PanelOffSetY
        End Get
        Set(ByVal value As Integer)
            _Group_PanelOffSetY = value
        End Set
    End Property
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set an Icon Showing Group Items are Present in the Main MenuItem"), Bindable(True), NotifyParentProperty(True), Editor(GetType(System.Web.UI.Design.UrlEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Group_PanelIcon() As String
        Get
            Return _Group_PanelIcon
        End Get
        Set(ByVal value As String)
            _Group_PanelIcon = value
        End Set
    End Property

    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set an Icon Showing Group Items are Present in the Main MenuItem"), Bindable(True), NotifyParentProperty(True)> _
    Public Property Group_PanelCss() As String
        Get
            Return _Group_PanelCss
        End Get
        Set(ByVal value As String)
            _Group_PanelCss = value
        End Set
    End Property
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the background color of the Group Panel"), NotifyParentProperty(True)> _
    Public Property Group_PanelBackgroundColor() As String
        Get
            Return _Group_PanelBackgroundColor
        End Get
        Set(ByVal value As String)
            _Group_PanelBackgroundColor = value
        End Set
    End Property
    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the MenuItem CellSpacing for this MenuItem"), NotifyParentProperty(True)> _
    Public Property Group_PanelCellSpacing() As Integer
        Get
            Return _Group_PanelCellSpacing
        End Get
        Set(ByVal value As Integer)
            _Group_PanelCellSpacing = value
        End Set
    End Property

    <Category("MenuItems_Group"), RefreshProperties(RefreshProperties.Repaint), Description("Set the MenuItem CellPadding for this MenuItem"), NotifyParentProperty(True)> _
    Public Property Group_PanelCellPadding() As Integer
        Get
            Return _Group_PanelCellPadding
        End Get
        Set(ByVal value As Integer)
            _Group_PanelCellPadding = value
        End Set
    End Property

End Class
''' <summary>
''' Typed wrapper over CollectionBase: every member forwards to the protected List, and reads use
''' DirectCast, which throws if the stored object is not MenuItems.
''' </summary>
Public Class MenuItem_CollectionEditor
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Index is zero-based; a value below 0 or at or past Count makes List throw.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As MenuItems
        Get
            Return DirectCast(List(index), MenuItems)
        End Get
        Set(ByVal Value As MenuItems)
            List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' The string is converted to the Integer position that List expects, so "2" reaches the third
    ''' entry and a non-numeric string fails that conversion; items are not looked up by Name.
    ''' </summary>
    Default Public Property Item(ByVal index As String) As MenuItems
        Get
            Return DirectCast(List(index), MenuItems)
        End Get
        Set(ByVal Value As MenuItems)
            List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Convert.ToInt32 turns False into 0 and True into 1, so Item(False) is the first entry and
    ''' Item(True) the second.
    ''' </summary>
    Default Public Property Item(ByVal index As Boolean) As MenuItems
        Get
            Return DirectCast(List(Convert.ToInt32(index)), MenuItems)
        End Get
        Set(ByVal Value As MenuItems)
            List(Convert.ToInt32(index)) = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends at the end and returns the new zero-based position, so the first Add returns 0 and
    ''' the third returns 2.
    ''' </summary>
    Public Function Add(ByVal value As MenuItems) As Integer
        Return List.Add(value)
    End Function

    ''' <summary>
    ''' Index may run from 0 to Count; Count appends, and anything else outside that range makes
    ''' List throw.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal value As MenuItems)
        List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' The entry is chosen by index alone, and the MenuItems argument plays no part in what is
    ''' removed.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer, ByVal value As MenuItems)

        ' An index below 0 or at or past Count takes the empty branch, so Remove(5, x) on a
        ' three-item list does nothing instead of throwing.
        If index > Count - 1 Or index < 0 Then
        Else
            List.RemoveAt(index)
        End If

    End Sub

    ''' <summary>
    ''' Only value is searched for; MenuItems does not override Equals, so a match must be the same
    ''' object, not an equal copy.
    ''' </summary>
    Public Function Contains(ByVal index As Integer, ByVal value As MenuItems) As Boolean
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' Copies the items into Array starting at index; the target must have room for Count elements
    ''' from that point.
    ''' </summary>
    Public Sub CopyTo(ByVal Array As System.Array, ByVal index As Integer)
        List.CopyTo(Array, index)
    End Sub

    ''' <summary>
    ''' Returns the position of that same MenuItems object, or -1 when it is not in the list.
    ''' </summary>
    Public Function IndexOf(ByVal index As Integer, ByVal value As MenuItems) As Integer
        Return List.IndexOf(value)
    End Function

    ''' <summary>
    ''' Same number as the inherited Count property.
    ''' </summary>
    Public Function GetCount() As Integer
        Return List.Count
    End Function
End Class
