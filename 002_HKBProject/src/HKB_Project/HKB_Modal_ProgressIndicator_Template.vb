Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Resources
Imports AjaxControlToolkit

Namespace HKB_Project
''' <summary>
''' Builds a modal "please wait" overlay as an ASP.NET template. When InstantiateIn runs, it clears
''' the container and adds a full-screen translucent mask, a bordered content panel, an
''' AlwaysVisibleControlExtender that keeps that panel on screen, and a table inside the panel
''' holding a spinner image and a localized label. The public fields must be set before
''' InstantiateIn is called: cs and rsType resolve the embedded image URLs, rm supplies the label
''' text, and the background and border colors style the panel. Child IDs are prefixed with this
''' control's ID so the extender can find its target panel.
''' </summary>
Public Class HKB_Modal_ProgressIndicator_Template
    Inherits System.Web.UI.WebControls.WebControl
    Implements System.Web.UI.ITemplate
    ''' <summary>
    ''' GetWebResourceUrl uses rsType to pick the assembly whose embedded resources are looked up,
    ''' so both fields must be set or the URL calls fail.
    ''' </summary>
    Public cs As ClientScriptManager
    Public rsType As Type
    Public Modal_Progress_ProgressURL As String
    Public Modal_Progress_FontColor As String
    Public Modal_Progress_ZIndex As String
    Public Modal_Progress_BGColor As String
    Public Modal_Progress_BorderColor As String
    Public Modal_Progress_BGImage As String
    ''' <summary>
    ''' Supplies the label text under the key "requesting page data"; if the key is absent,
    ''' GetString returns Nothing and the label renders empty.
    ''' </summary>
    Public rm As ResourceManager
    Public Sub InstantiateIn(container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn

        ' Clearing first means instantiating into the same container again replaces the overlay
        ' rather than stacking a second copy.
        container.Controls.Clear()

        'define the modal background image
        Dim bgImage As String = Nothing
        Dim imageURL As String = Nothing
        ' The resource names must match the names of the images embedded in rsType's assembly.
        bgImage = cs.GetWebResourceUrl(rsType, "HKB_Project.modal_ProgressIndicator.png")
        imageURL = cs.GetWebResourceUrl(rsType, "HKB_Project.modalProgress32.gif")

        'create comments for debugging purposes to identify what the control is doing
        Dim debugComment As New LiteralControl()
        debugComment.Text = "<!-- cyneVik Online Marketing Copyright 2013 - HKB_Project progress template V1.2 for ASP.NET 4.0 -->" & vbCrLf
        container.Controls.Add(debugComment)


        'create the modal mask to block input behind
        Dim modalMask As New Panel()
        With modalMask
            ' With ID "wait", the mask becomes "waitpanel_ModalMask"; the prefix keeps IDs
            ' distinct when several instances share a page.
            .ID = ID & "panel_ModalMask"
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#404040")
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "100%")
            ' The mask's z-index of 101000 sits below the content panel's 101010, so the panel
            ' stays clickable above the mask.
            .Style.Add(HtmlTextWriterStyle.ZIndex, "101000")
            .Style.Add(HtmlTextWriterStyle.Position, "fixed")
            .Style.Add(HtmlTextWriterStyle.Top, "0px")
            .Style.Add(HtmlTextWriterStyle.Left, "0px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#404040")
            ' These three declarations each give 40% opacity, for browsers that read different
            ' properties.
            .Style.Add(HtmlTextWriterStyle.Filter, "alpha(opacity=40)")
            .Style.Add("-moz-opacity", ".40")
            .Style.Add("opacity", ".4")
        End With
        container.Controls.Add(modalMask)


        'create the modal progress indicator 
        Dim modalProgressContainer As New Panel()
        With modalProgressContainer
            .ID = ID & "panel_ModalContent"
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
            .Style.Add(HtmlTextWriterStyle.Height, "200px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.ZIndex, "101010")
            .Style.Add(HtmlTextWriterStyle.Position, "absolute")
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
            ' This is only the starting position; the extender added below repositions the panel.
            .Style.Add(HtmlTextWriterStyle.Top, "30%")
            .Style.Add(HtmlTextWriterStyle.Left, "40%")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, Modal_Progress_BGColor)
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, bgImage)
            .Style.Add("background-repeat", "no-repeat")
            .Style.Add("background-position", "0px 0px")
            ' If Modal_Progress_BorderColor is empty, the rule becomes "solid 2px " with no color.
            .Style.Add("border", "solid 2px " & Modal_Progress_BorderColor)
        End With
        'add the modal window to the page
        container.Controls.Add(modalProgressContainer)


        'create alwaysVisibleControl Ajax component to keep the modal panel in view
        Dim modal_position As New AlwaysVisibleControlExtender
        With modal_position
            ' Must equal the content panel's ID built above; changing either string alone breaks
            ' the extender's lookup.
            .TargetControlID = ID & "panel_ModalContent"
            .VerticalSide = VerticalSide.Middle
            ' The horizontal offset of 150 is half the panel's 300px width, and the vertical
            ' offset of 100 is half its 200px height.
            .VerticalOffset = 100
            .HorizontalSide = HorizontalSide.Center
            .HorizontalOffset = 150
        End With
        'add the ajax alwaysVisible behavior to the modal panel
        container.Controls.Add(modal_position)


        '(1.1 version) add progress label for all processes
        Dim modalProgressComponentTable As New Table()
        With modalProgressComponentTable
            .CellPadding = 0
            .CellSpacing = 0
            ' The width is set both as a property and as a style, so the table matches the panel's
            ' 300px.
            .Width = Unit.Pixel(300)
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
        End With
        modalProgressContainer.Controls.Add(modalProgressComponentTable)

        'add header for processing
        Dim HKB_ProcessingHeaderRow As New TableRow()
        modalProgressComponentTable.Controls.Add(HKB_ProcessingHeaderRow)
        Dim HKB_ProcessingHeaderCell As New TableCell()
        With HKB_ProcessingHeaderCell
            .VerticalAlign = VerticalAlign.Middle
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
            ' The 100px image row plus the 46px label row take 146px of the panel's 200px height.
            .Style.Add(HtmlTextWriterStyle.Height, "100px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
        End With
        HKB_ProcessingHeaderRow.Controls.Add(HKB_ProcessingHeaderCell)

        'add the flower spin animation when processing data
        Dim modalImage As New Image
        With modalImage
            .ImageAlign = ImageAlign.Bottom
            .ImageUrl = imageURL
            .Style.Add(HtmlTextWriterStyle.PaddingTop, "50px")
            .Style.Add(HtmlTextWriterStyle.MarginTop, "10px")
        End With
        HKB_ProcessingHeaderCell.Controls.Add(modalImage)

        '[row container]
        Dim HKB_ProcessingLabelRow As New TableRow()
        modalProgressComponentTable.Controls.Add(HKB_ProcessingLabelRow)

        '[cell container]
        Dim HKB_ProcessingLabelCell As New TableCell()
        With HKB_ProcessingLabelCell
            .Style.Add(HtmlTextWriterStyle.Width, "300px")
            .Style.Add(HtmlTextWriterStyle.Height, "46px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
        End With
        HKB_ProcessingLabelRow.Controls.Add(HKB_ProcessingLabelCell)

        Dim HKB_ProcessingLabel As New Label
        With HKB_ProcessingLabel
            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "top")
            .Style.Add(HtmlTextWriterStyle.Top, "10px")
            .Style.Add(HtmlTextWriterStyle.FontFamily, "arial, sans-serif")
            .Style.Add(HtmlTextWriterStyle.Color, "#FFFFFF")
            .Style.Add(HtmlTextWriterStyle.FontSize, "1.0em")
            .Style.Add(HtmlTextWriterStyle.FontWeight, "600")
            .Style.Add("letter-spacing", "+1px")
            ' Label text comes from rm, so the message follows whatever culture rm resolves.
            .Text = rm.GetString("requesting page data")
        End With
        HKB_ProcessingLabelCell.Controls.Add(HKB_ProcessingLabel)


        'add the table that sets the width for all the modal progress messages directed to the user.
        '[row container]
        Dim HKB_ProcessingProgressRow As New TableRow()
        modalProgressComponentTable.Controls.Add(HKB_ProcessingProgressRow)

        '[cell container]
        Dim HKB_ProcessingProgressCell As New TableCell()
        ' This third cell gets no style or content, so it renders as an empty row.
        With HKB_ProcessingProgressCell

        End With
        HKB_ProcessingProgressRow.Controls.Add(HKB_ProcessingProgressCell)

    End Sub

End Class
End Namespace
