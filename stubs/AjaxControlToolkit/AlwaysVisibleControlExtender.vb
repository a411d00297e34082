' Stand-in for AjaxControlToolkit's AlwaysVisibleControlExtender, written for this project: it keeps
' its target panel fixed in the browser window at the given side and offsets, with a small script.
Imports System.Web.UI

Namespace AjaxControlToolkit
    Public Enum VerticalSide
        Top
        Middle
        Bottom
    End Enum

    Public Enum HorizontalSide
        Left
        Center
        Right
    End Enum

    Public Class AlwaysVisibleControlExtender
        Inherits Control

        Public Property TargetControlID As String
        Public Property VerticalSide As VerticalSide
        Public Property VerticalOffset As Integer
        Public Property HorizontalSide As HorizontalSide
        Public Property HorizontalOffset As Integer

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            ' An unknown TargetControlID makes this stub render nothing, whereas the ASP.NET
            ' extender control throws an InvalidOperationException.
            Dim target As Control = NamingContainer.FindControl(TargetControlID)
            If target Is Nothing Then Return
            Dim top As String = {"0px", "50%", "auto"}(VerticalSide)
            Dim left As String = {"0px", "50%", "auto"}(HorizontalSide)
            writer.Write("<script type=""text/javascript"">(function(){var s=document.getElementById('" & target.ClientID & "').style;" &
                         "s.position='fixed';s.top='" & top & "';s.left='" & left & "';" &
                         If(VerticalSide = VerticalSide.Bottom, "s.bottom='" & VerticalOffset & "px';", "s.marginTop='" & If(VerticalSide = VerticalSide.Middle, -VerticalOffset, VerticalOffset) & "px';") &
                         If(HorizontalSide = HorizontalSide.Right, "s.right='" & HorizontalOffset & "px';", "s.marginLeft='" & If(HorizontalSide = HorizontalSide.Center, -HorizontalOffset, HorizontalOffset) & "px';") &
                         "})();</script>")
        End Sub
    End Class
End Namespace
