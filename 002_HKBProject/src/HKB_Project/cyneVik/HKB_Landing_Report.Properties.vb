' Holds the modal progress overlay style settings of HKB_Landing_Report, keeping each value in the
' control's ViewState so it round-trips with the page's view state across postbacks. Each getter
' reads its own ViewState key and falls back to a fixed default only when that key holds nothing,
' while each setter writes that same key.
Imports System
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Script.Serialization
Imports AjaxControlToolkit
Imports AjaxControlToolkit.UpdatePanelAnimationExtender
Imports AjaxControlToolkit.CollapsiblePanelExtender

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Landing_Report
    Inherits WebControl

    ''' <summary>
    ''' Three language choices, declared with default underlying values 0, 1 and 2.
    ''' </summary>
    Public Enum _Localization
        English
        Française
        Español
    End Enum


    '___________________________________________________________________________
    <Category("Modal Progress Properties")> _
    <Bindable(True)> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    Property Modal_Progress_BGColor() As String
        Get
            Dim s As String = CStr(ViewState("Modal_Progress_BGColor"))
            ' CStr of a missing ViewState entry yields Nothing, so the default applies only when
            ' no value has been set; an explicitly stored empty string is returned as is.
            If s Is Nothing Then
                Return "#000000"
            Else
                Return s
            End If
        End Get

        Set(ByVal Value As String)
            ' Storing the value in ViewState rather than a field keeps it across postbacks.
            ViewState("Modal_Progress_BGColor") = Value
        End Set
    End Property

    '___________________________________________________________________________
    <Category("Modal Progress Properties")> _
    <Bindable(True)> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    Property Modal_Progress_BorderColor() As String
        Get
            Dim s As String = CStr(ViewState("Modal_Progress_BorderColor"))
            If s Is Nothing Then
                Return "#404040"
            Else
                Return s
            End If
        End Get

        Set(ByVal Value As String)
            ViewState("Modal_Progress_BorderColor") = Value
        End Set
    End Property

    '___________________________________________________________________________
    <Category("Modal Progress Properties")> _
    <Bindable(True)> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    Property Modal_Progress_ZIndex() As String
        Get
            ' The z-index is kept and returned as text without parsing, so any string set here
            ' passes through unchanged.
            Dim s As String = CStr(ViewState("Modal_Progress_ZIndex"))
            If s Is Nothing Then
                Return "101010"
            Else
                Return s
            End If
        End Get

        Set(ByVal Value As String)
            ViewState("Modal_Progress_ZIndex") = Value
        End Set
    End Property

End Class
End Namespace
