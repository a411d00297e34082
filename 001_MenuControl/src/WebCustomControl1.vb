' Renders one stored string as the whole content of a web control, keeping it in view state so it
' survives postbacks.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

<DefaultProperty("Text"), ToolboxData("<{0}:WebCustomControl1 runat=server></{0}:WebCustomControl1>")> _
Public Class WebCustomControl1
    Inherits WebControl
    <Bindable(True), Category("Appearance"), DefaultValue(""), Localizable(True)> _
    Public Property Text() As [String]
        Get
            ' ViewState holds Nothing until Text is set, so an unset control reads as an empty
            ' string.
            Dim s As String = CStr(ViewState("Text"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get

        Set(ByVal value As [String])
            ViewState("Text") = value
        End Set
    End Property

    ''' <summary>
    ''' Only the inner content is written here; WebControl renders the surrounding tag and its
    ''' attributes.
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        writer.Write(Text)
    End Sub
End Class
