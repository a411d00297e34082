' Holds the settings of one menu group item as plain designer properties: text, link target and
' URL, CSS, font, colors, offsets, size, icon and roll-over images. Each property reads and writes
' its own private field with no checks, so empty, negative or repeated values are kept exactly as
' given. The attributes shape the designer's property grid. Category sorts entries into sections,
' and RefreshProperties.Repaint redraws the grid after an edit. NotifyParentProperty(True) passes
' an edit up to the owning property, so a collection holding these items sees the change.
#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Web.UI
Imports System.Web.UI.Design
#End Region

Public Class GroupMenuItems
#Region "Declarations"
    ''' <summary>
    ''' Backs Name; the uniqueness asked for in its Description is not checked anywhere in this
    ''' class.
    ''' </summary>
    Private _Group_Name As String
    Private _Group_Value As String
    Private _Group_IsHyperLink As Boolean
    Private _Group_Url As String
    ''' <summary>
    ''' Kept as a String although Group_URL_Target exposes the _Group_URLTarget enum. VB's implicit
    ''' conversion therefore stores the member's number as text, for example "2" for _parent, and an
    ''' unset Nothing reads back as 0, which is None.
    ''' </summary>
    Private _Group_URL_Target As String
    Private _Group_Css As String
    Private _Group_FontBold As Boolean
    Private _Group_FontColor As String
    Private _Group_BackgroundColor As String
    ''' <summary>
    ''' Offsets are signed, so negative values are accepted and kept; both start at 0.
    ''' </summary>
    Private _Group_OffSet_X As Integer
    Private _Group_OffSet_Y As Integer
    Private _Group_ShowUnderline As Boolean
    ''' <summary>
    ''' Height and width start at 0 until set, and no minimum or maximum is enforced.
    ''' </summary>
    Private _Group_Height As Integer
    Private _Group_Width As Integer
    Private _Group_Icon_Url As String
    ''' <summary>
    ''' Declared without a type, so it is an Object holding the boxed alignment value written by
    ''' Group_Text_Alignment.
    ''' </summary>
    Private _Group_Text_Alignment
    Private _Group_ImageUrl As String
    Private _Group_RollOver_ImageUrl As String
    Private _Group_RollOver_BackgroundColor As String
    Private _Group_RollOver_FontColor As String
#End Region
    ''' <summary>
    ''' Parameterless, so designer tooling can create a fresh item. Every field then starts at its
    ''' default: Nothing for strings, False for flags and 0 for numbers.
    ''' </summary>
    Public Sub New()

    End Sub
#Region "Enumerations"
    ''' <summary>
    ''' None is first, so an unset target has value 0. The other members carry the leading
    ''' underscore of HTML frame target names such as _blank and _top.
    ''' </summary>
    Public Enum _Group_URLTarget
        None
        _blank
        _parent
        _search
        _self
        _top
    End Enum

    ''' <summary>
    ''' NotSet is last with value 3, so an enum variable left at its default 0 means Left, not
    ''' NotSet.
    ''' </summary>
    Public Enum _Group_TextAlignment
        Left
        Center
        Right
        NotSet
    End Enum
#End Region

#Region "Properties"

    ''' <summary>
    ''' Shown in the "Group" category together with Value. The other item settings sit under "Group
    ''' MenuItems" or "Group_Behavior".
    ''' </summary>
    <Description("Assign the Name of your MenuItem, must be unique")> _
     <RefreshProperties(RefreshProperties.Repaint)> _
       <Category("Group")> _
        <NotifyParentProperty(True)> _
    Public Property Name() As String
        Get
            Return _Group_Name
        End Get
        Set(ByVal value As String)
            _Group_Name = value
        End Set
    End Property

    <Description("Assign the Text value for your Label or Hyperlink")> _
  <Category("Group")> _
  <RefreshProperties(RefreshProperties.Repaint)> _
  <NotifyParentProperty(True)> _
    Public Property Value() As String
        Get
            Return _Group_Value
        End Get
        Set(ByVal value As String)
            _Group_Value = value
        End Set
    End Property

    ''' <summary>
    ''' Bindable(True) offers this property for data binding in the designer, on top of the grid
    ''' attributes shared by the other properties.
    ''' </summary>
    <Bindable(True)> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group_Behavior")> _
    <Description("Set the target of the URL, such as self, or new browser session")> _
     <NotifyParentProperty(True)> _
    Public Property Group_URL_Target() As _Group_URLTarget
        Get
            ' The String field is converted back to the enum on the way out, for example "5"
            ' becomes _top.
            Return _Group_URL_Target
        End Get
        Set(ByVal value As _Group_URLTarget)
            ' Assigning the enum to the String field stores its number as text, not its name.
            _Group_URL_Target = value
        End Set
    End Property
    ''' <summary>
    ''' Only a flag; nothing in this class ties it to Group_Url or stops a URL being set when it is
    ''' False.
    ''' </summary>
    <Description("Select True if this MenuItem is a link, or False if it's a Seperator or Label")> _
               <RefreshProperties(RefreshProperties.Repaint)> _
     <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    Public Property Group_IsHyperLink() As Boolean
        Get
            Return _Group_IsHyperLink
        End Get
        Set(ByVal value As Boolean)
            _Group_IsHyperLink = value
        End Set
    End Property

    ''' <summary>
    ''' The UrlEditor attribute gives the grid a URL picker, but the chosen text is stored
    ''' unvalidated.
    ''' </summary>
    <Description("Select the destination Url of your Hyperlink")> _
<Category("Group MenuItems")> _
      <RefreshProperties(RefreshProperties.Repaint)> _
     <NotifyParentProperty(True)> _
    <Editor(GetType(UrlEditor), GetType(UITypeEditor))> _
    Public Property Group_Url() As String
        Get
            Return _Group_Url
        End Get
        Set(ByVal value As String)
            _Group_Url = value
        End Set
    End Property


    <Bindable(True)> _
     <NotifyParentProperty(True)> _
     <RefreshProperties(RefreshProperties.Repaint)> _
    <Description("Set the horizontal alignment of the text for this MenuItem")> _
    <Category("Group MenuItems")> _
    Public Property Group_Text_Alignment() As _Group_TextAlignment
        Get
            ' CStr first turns the stored Object into text, and the return then converts that text
            ' to _Group_TextAlignment.
            Return CStr(_Group_Text_Alignment)
        End Get
        Set(ByVal value As _Group_TextAlignment)
            ' The enum value is boxed into the untyped Object field.
            _Group_Text_Alignment = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as free text, so one or several class names are kept exactly as entered.
    ''' </summary>
    <Description("Assign a Css value to your MenuItem")> _
 <Category("Group MenuItems")> _
 <RefreshProperties(RefreshProperties.Repaint)> _
 <NotifyParentProperty(True)> _
    Public Property Group_Css() As String
        Get

            Return _Group_Css

        End Get
        Set(ByVal value As String)
            _Group_Css = value
        End Set
    End Property

    ''' <summary>
    ''' False by default, so an item keeps the normal font weight until this is set.
    ''' </summary>
    <Description("Override the default value of your font weight")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    Public Property Group_FontBold() As Boolean
        Get
            Return _Group_FontBold
        End Get
        Set(ByVal value As Boolean)
            _Group_FontBold = value
        End Set
    End Property

    ''' <summary>
    ''' Colors are Strings, not Color values, so any text is accepted and nothing checks its format.
    ''' </summary>
    <Description("Override the default color of your text")> _
               <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_FontColor() As String
        Get
            Return _Group_FontColor
        End Get
        Set(ByVal value As String)
            _Group_FontColor = value
        End Set
    End Property

    ''' <summary>
    ''' Same free-text handling as Group_FontColor, but stored in its own background field.
    ''' </summary>
    <Description("Override the default color of your text")> _
                       <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    Public Property Group_BackgroundColor() As String
        Get
            Return _Group_BackgroundColor
        End Get
        Set(ByVal value As String)
            _Group_BackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Backs the X offset directly, with no clamping in either direction.
    ''' </summary>
    <Description("Adjust your text left or right")> _
               <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_OffSet_X() As Integer
        Get
            Return _Group_OffSet_X
        End Get
        Set(ByVal value As Integer)
            _Group_OffSet_X = value
        End Set
    End Property


    <Description("Adjust your MenuItem text up or down")> _
              <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    Public Property Group_OffSet_Y() As Integer
        Get
            Return _Group_OffSet_Y
        End Get
        Set(ByVal value As Integer)
            _Group_OffSet_Y = value
        End Set
    End Property

    ''' <summary>
    ''' The public name Group_ItemHeight maps onto the _Group_Height field, and Group_ItemWidth
    ''' likewise onto _Group_Width.
    ''' </summary>
    <Description("Set the Height of the MenuItem")> _
                <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_ItemHeight() As Integer
        Get
            Return _Group_Height
        End Get
        Set(ByVal value As Integer)
            _Group_Height = value
        End Set
    End Property

    <Description("Set the width of the MenuItem")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
        <Category("Group MenuItems")> _
        <NotifyParentProperty(True)> _
    Public Property Group_ItemWidth() As Integer
        Get
            Return _Group_Width
        End Get
        Set(ByVal value As Integer)
            _Group_Width = value
        End Set
    End Property

    ''' <summary>
    ''' False by default; only the flag is stored here.
    ''' </summary>
    <Description("Use the underline attribute for your hyperlink text description")> _
               <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_ShowUnderline() As Boolean
        Get
            Return _Group_ShowUnderline
        End Get
        Set(ByVal value As Boolean)
            _Group_ShowUnderline = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same UrlEditor picker as Group_Url; an empty or Nothing path is kept as is.
    ''' </summary>
    <Description("Place an Icon Image to the left of the MenuItem text")> _
               <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    <Editor(GetType(UrlEditor), GetType(UITypeEditor))> _
    Public Property Group_Icon_Url() As String
        Get
            Return _Group_Icon_Url
        End Get
        Set(ByVal value As String)
            _Group_Icon_Url = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from Value, so an item can hold both text and an image URL at once.
    ''' </summary>
    <Description("Use a Image instead of text for this MenuItem")> _
       <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    <Editor(GetType(UrlEditor), GetType(UITypeEditor))> _
    Public Property Group_Image_Url() As String
        Get
            Return _Group_ImageUrl
        End Get
        Set(ByVal value As String)
            _Group_ImageUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Its Description ties it to image items, but the setter stores it whether or not
    ''' Group_Image_Url is set.
    ''' </summary>
    <Description("Select a Roll-Over Image for this MenuItem, If you are using Images instead of text")> _
     <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
     <NotifyParentProperty(True)> _
    <Editor(GetType(UrlEditor), GetType(UITypeEditor))> _
    Public Property Group_RollOver_ImageUrl() As String
        Get
            Return _Group_RollOver_ImageUrl
        End Get
        Set(ByVal value As String)
            _Group_RollOver_ImageUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Free text like the other colors, held apart from Group_BackgroundColor so the normal and
    ''' roll-over states can differ.
    ''' </summary>
    <Description("Select a Roll-Over Background for this MenuItem")> _
                <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_RollOver_BackgroundColor() As String
        Get
            Return _Group_RollOver_BackgroundColor
        End Get
        Set(ByVal value As String)
            _Group_RollOver_BackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' The last roll-over setting, matching Group_FontColor and likewise stored without validation.
    ''' </summary>
    <Description("Select a Roll-Over FontColor for this MenuItem")> _
                <RefreshProperties(RefreshProperties.Repaint)> _
    <Category("Group MenuItems")> _
    <NotifyParentProperty(True)> _
    Public Property Group_RollOver_FontColor() As String
        Get
            Return _Group_RollOver_FontColor
        End Get
        Set(ByVal value As String)
            _Group_RollOver_FontColor = value
        End Set
    End Property

#End Region
End Class
