' Builds a three-part dashboard banner as nested HTML tables inside panelContainer: a 2×2 grid of
' image links to the landing, keyword, crawler and rampart pages, a summary block with domain
' name, page landings and bounce rate, and a small statistics block with a ranking image, landings
' per month and a start date. The one method creates every control in a fixed parent-to-child
' order and keeps the value-bearing labels and the ranking image in class fields. Code elsewhere
' in the class can then change their Text or ImageUrl after the build. All images come from
' embedded web resources resolved through the page's ClientScriptManager.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik
    Partial Public Class HKB_Landing_Report
        Inherits WebControl

#Region " Private Controls "
        ''' <summary>
        ''' Host for the whole banner; module_HKB_MainMenu adds its outer table here, so this must
        ''' hold a Panel before that method runs or the first Controls.Add throws
        ''' NullReferenceException.
        ''' </summary>
        Private panelContainer As Panel
        ''' <summary>
        ''' These labels are kept as fields rather than locals so other members can overwrite the
        ''' domain name, landing count and bounce rate after the layout is built; they stay Nothing
        ''' until module_HKB_MainMenu has run.
        ''' </summary>
        Private lbl_HKB_Landing_DomainName As Label
        Private lbl_HKB_Landing_PageLandings As Label
        Private lbl_HKB_Landing_BounceRate As Label

        ''' <summary>
        ''' Value slots for the statistics column; lbl_Statisitcs_Field and lbl_FileDate_Field are
        ''' created with no Text, so they render empty until something assigns them.
        ''' </summary>
        Private lbl_Statisitcs_Field As Label
        ''' <summary>
        ''' Ranking indicator image, exposed as a field so its ImageUrl can be swapped after the
        ''' build.
        ''' </summary>
        Private img_Performance As Image
        Private lbl_FileDate_Field As Label
#End Region

#Region " HKB_Landing_Panel"

        'HKB_Landing_Panel
        Private Sub module_HKB_MainMenu()
            ' Creates the full control tree in one pass, so it needs Page to be set (for
            ' ClientScript) and panelContainer to exist. Each call appends a new outer table and
            ' re-points every label and image field at the new instances; a second call would
            ' leave the first table in place, no longer reachable through the fields.
            Dim cs As ClientScriptManager = Page.ClientScript
            ' GetWebResourceUrl looks resources up in the assembly of this type, so using
            ' Me.GetType() ties every image below to the assembly that defines the running control
            ' class.
            Dim cstype As Type = Me.GetType()

            'DefKeywordViewTable
            Dim DefKeywordViewTable As New Table
            With DefKeywordViewTable
                .CellPadding = 0
                .CellSpacing = 0
                ' The outer table takes its width, CSS class and tooltip from the control's own
                ' WebControl properties, so the page author sizes the banner through the control
                ' tag.
                .Style.Add(HtmlTextWriterStyle.Width, MyBase.Width.ToString)
                .CssClass = MyBase.CssClass
                .ToolTip = MyBase.ToolTip
            End With
            panelContainer.Controls.Add(DefKeywordViewTable)

            'This Defines the LandingMenu Row
            Dim DefLandingMenuRow As New TableRow
            ' The outer table has exactly one row holding three cells, added left to right: links
            ' (300px), summary (350px) and statistics (200px).
            DefKeywordViewTable.Controls.Add(DefLandingMenuRow)

            'This Defines the LandingMenu LinksView Cell
            Dim DefLandingLinksCell As New TableCell
            With DefLandingLinksCell
                ' 64px is two stacked 32px link rows, matching the inner link table built next.
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "300px")

            End With
            DefLandingMenuRow.Controls.Add(DefLandingLinksCell)

            'This Defines the MenuLinksViewTable
            Dim DefLandingMenuLinksTable As New Table
            With DefLandingMenuLinksTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "300px")
                .Style.Add(HtmlTextWriterStyle.Height, "64px")

            End With
            ' The nested table gives the 300px cell a 2×2 grid: two rows, each with two 150px ×
            ' 32px cells, one image link per cell.
            DefLandingLinksCell.Controls.Add(DefLandingMenuLinksTable)

            'This Defines the LandingMenu Row
            Dim DefLandingLinksRow As New TableRow
            DefLandingMenuLinksTable.Controls.Add(DefLandingLinksRow)

            'This Defines the LandingMenu Landing - Link Cell
            Dim DefLandingCell As New TableCell
            With DefLandingCell
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")

            End With
            DefLandingLinksRow.Controls.Add(DefLandingCell)

            'This Defines the LandingMenu Image Link
            Dim LandingPageLink_Image As New HyperLink
            With LandingPageLink_Image
                ' Link IDs are prefixed with this control's ID, so two instances in the same
                ' naming container get distinct link IDs as long as their own IDs differ; with no
                ' ID set, VB's & treats Nothing as empty and the ID is just the suffix.
                .ID = Me.ID & "_hl_LandingPage_Link"
                ' Only the landing link uses the _ON variant of its image; the keyword, crawler
                ' and rampart links use their plain images.
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Landings_ON.png")
                ' The ~ path is application-relative and is resolved to the application root when
                ' the HyperLink renders. The same applies to the other three links.
                .NavigateUrl = "~/cyneVik/HKB/HKB_Landing.aspx"
                ' _self opens the target page in the same frame instead of a new window. Every
                ' link in the grid does this.
                .Target = "_self"
                .ToolTip = "Examine actual current page landing results from search engines"
            End With
            DefLandingCell.Controls.Add(LandingPageLink_Image)

            'This Defines the LandingMenu Keyword - Link Cell
            Dim DefKeywordCell As New TableCell
            With DefKeywordCell
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")

            End With
            DefLandingLinksRow.Controls.Add(DefKeywordCell)

            'This Defines the LandingMenu Image Link
            Dim KeywordsLink_Image As New HyperLink
            With KeywordsLink_Image
                .ID = Me.ID & "_hl_Keywords_Link"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Keywords.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Keyword.aspx"
                .Target = "_self"
                .ToolTip = "This is a detailed view into the actual keywords used to locate your website."
            End With
            DefKeywordCell.Controls.Add(KeywordsLink_Image)

            'This Defines the LandingMenu Row
            Dim DefCrawlerLinksRow As New TableRow
            ' Second row of the link grid: crawler on the left, rampart on the right, mirroring
            ' the landing/keyword row above.
            DefLandingMenuLinksTable.Controls.Add(DefCrawlerLinksRow)

            'This Defines the LandingMenu Crawler - Link Cell
            Dim DefCrawlerCell As New TableCell
            With DefCrawlerCell
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")

            End With
            DefCrawlerLinksRow.Controls.Add(DefCrawlerCell)

            'This Defines the LandingMenu Image Link
            Dim CrawlerLink_Image As New HyperLink
            With CrawlerLink_Image
                .ID = Me.ID & "_hl_Crawlers_Link"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Crawlers.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Crawler.aspx"
                .Target = "_self"
                .ToolTip = "Examine and confirm that your website is being crawled by search engines."
            End With
            DefCrawlerCell.Controls.Add(CrawlerLink_Image)

            'This Defines the LandingMenu Rampart - Link Cell
            Dim DefRampartCell As New TableCell
            With DefRampartCell
                .Style.Add(HtmlTextWriterStyle.Width, "150px")
                .Style.Add(HtmlTextWriterStyle.Height, "32px")

            End With
            DefCrawlerLinksRow.Controls.Add(DefRampartCell)

            'This Defines the LandingMenu Image Link
            Dim RampartLink_Image As New HyperLink
            With RampartLink_Image
                .ID = Me.ID & "_hl_Rampart_Link"
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.ib_Rampart.png")
                .NavigateUrl = "~/cyneVik/HKB/HKB_Rampart.aspx"
                .Target = "_self"
                .ToolTip = "This is a primitive defense system built into the HKB project, to protect your website from bad crawlers"
            End With
            DefRampartCell.Controls.Add(RampartLink_Image)

            'This Defines the LandingsStatusCell
            Dim LandingSummaryCell As New TableCell
            ' Middle cell of the outer row: holds the summary table over a background image.
            With LandingSummaryCell
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "350px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")

                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                ' The background image is an embedded resource, and no-repeat draws it once from
                ' the top-left corner instead of tiling it across the 350px cell.
                .Style.Add(HtmlTextWriterStyle.BackgroundImage, cs.GetWebResourceUrl(cstype, "HKB_Project.HKB_BG_StatusPanel_300x64.png"))
                .Style.Add("background-repeat", "no-repeat")
                ' Top alignment keeps the summary rows at the top of the 64px cell rather than
                ' centered vertically.
                .VerticalAlign = VerticalAlign.Top

            End With
            DefLandingMenuRow.Controls.Add(LandingSummaryCell)

            'This Defines the LandingSummaryTable
            Dim LandingSummaryTable As New Table
            With LandingSummaryTable
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "340px")
                .Attributes.Add("border", "0")
            End With
            ' The 340px summary table plus the cell's 5px left padding comes to 345px, which fits
            ' inside the 350px cell.
            LandingSummaryCell.Controls.Add(LandingSummaryTable)

            'This Defines the LandingMenuRow
            Dim DefDomainNameRow As New TableRow
            LandingSummaryTable.Controls.Add(DefDomainNameRow)

            'This Defines the LandingMenuCell
            Dim DefDomainNameCell As New TableCell
            With DefDomainNameCell
                ' Spans both columns, because each of the rows below has a caption cell and a
                ' value cell.
                .ColumnSpan = 2
                .Style.Add(HtmlTextWriterStyle.Height, "22px")
                .Style.Add(HtmlTextWriterStyle.Width, "340")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "5px")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")

            End With
            DefDomainNameRow.Controls.Add(DefDomainNameCell)

            'This Defines the LandingDomainNameLabel
            lbl_HKB_Landing_DomainName = New Label
            With lbl_HKB_Landing_DomainName
                .CssClass = Me.CssStyle_LabelText
                ' Captions use Text_FontColor while the value labels below use
                ' TextValue_FontColor, so captions and numbers can be colored independently.
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "www.yourdomain.com"
            End With
            DefDomainNameCell.Controls.Add(lbl_HKB_Landing_DomainName)

            'This Defines the LandingMenuRow
            Dim DefDirSearchRow As New TableRow
            LandingSummaryTable.Controls.Add(DefDirSearchRow)

            'This Defines the LandingMenuCell
            Dim DefLandingMsgCell As New TableCell
            With DefLandingMsgCell
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Direct Search Engine Page Landings:"

            End With
            DefDirSearchRow.Controls.Add(DefLandingMsgCell)

            'This Defines the LandingMenuCell
            Dim DefLandingResponseCell As New TableCell
            With DefLandingResponseCell
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

            End With
            DefDirSearchRow.Controls.Add(DefLandingResponseCell)

            'This Defines the LandingMenuLabel
            lbl_HKB_Landing_PageLandings = New Label
            With lbl_HKB_Landing_PageLandings
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                .Text = "15"
            End With
            DefLandingResponseCell.Controls.Add(lbl_HKB_Landing_PageLandings)

            'This Defines the LandingMenuRow
            Dim DefBounceRateRow As New TableRow
            LandingSummaryTable.Controls.Add(DefBounceRateRow)

            'This Defines the LandingMenuCell
            Dim DefBounceRateMsgCell As New TableCell
            With DefBounceRateMsgCell
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "240")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Direct Search Engine Bounce Rate:"

            End With
            DefBounceRateRow.Controls.Add(DefBounceRateMsgCell)

            'This Defines the LandingMenuCell
            Dim DefBounceRateResponseCell As New TableCell
            ' Value cell for the bounce rate; it carries both a Text value and the bounce-rate
            ' label added just below.
            With DefBounceRateResponseCell
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Height, "18px")
                .Style.Add(HtmlTextWriterStyle.Width, "100")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                .Text = "15"
            End With
            DefBounceRateRow.Controls.Add(DefBounceRateResponseCell)

            'This Defines the LandingMenuLabel
            lbl_HKB_Landing_BounceRate = New Label
            With lbl_HKB_Landing_BounceRate
                .CssClass = Me.CssStyle_LabelText
                .Style.Add(HtmlTextWriterStyle.Color, Me.TextValue_FontColor)
                .Text = "0%"
            End With
            DefBounceRateResponseCell.Controls.Add(lbl_HKB_Landing_BounceRate)

            'This Defines the VariableStatisticsCell
            Dim VariableStatisticsCell As New TableCell
            ' Right-hand cell of the outer row; it holds three caption/value rows of statistics.
            With VariableStatisticsCell
                .Style.Add(HtmlTextWriterStyle.Height, "64px")
                .Style.Add(HtmlTextWriterStyle.Width, "200px")
            End With
            DefLandingMenuRow.Controls.Add(VariableStatisticsCell)

            'This Defines the VariableStatisticsTable
            Dim DefVariableStatisticsTable As New Table
            With DefVariableStatisticsTable
                .CellPadding = 0
                .CellSpacing = 0
                ' 95% of the 200px cell gives a 190px table, so each 70%/30% row below splits into
                ' about 133px of caption and 57px of value.
                .Style.Add(HtmlTextWriterStyle.Width, "95%")
                .Attributes.Add("border", "0")
            End With
            VariableStatisticsCell.Controls.Add(DefVariableStatisticsTable)

            'This Defines the 1st StatisticsRow
            Dim DefAboutHKBStatsRow As New TableRow
            DefVariableStatisticsTable.Controls.Add(DefAboutHKBStatsRow)

            'This Defines the StatisticsCell
            Dim DefWebsiteRankingMsgCell As New TableCell
            With DefWebsiteRankingMsgCell
                .CssClass = Me.CssStyle_Text
                ' Caption column of the statistics rows. Each of the three rows uses the same
                ' 70%/30% split and 16px height, so the columns line up.
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Site Ranking:"
            End With
            DefAboutHKBStatsRow.Controls.Add(DefWebsiteRankingMsgCell)

            'This Defines the StatisticsCell
            Dim DefWebsitePerformanceCell As New TableCell
            With DefWebsitePerformanceCell
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
            End With
            DefAboutHKBStatsRow.Controls.Add(DefWebsitePerformanceCell)

            'This is used to identify the Img - Index_10.png
            img_Performance = New Image
            With img_Performance
                ' AbsMiddle lines up the image's middle with the middle of the surrounding line
                ' inside the 16px row.
                .ImageAlign = ImageAlign.AbsMiddle
                .ImageUrl = cs.GetWebResourceUrl(cstype, "HKB_Project.Index_10.png")
            End With
            DefWebsitePerformanceCell.Controls.Add(img_Performance)


            'This Defines the 2nd StatisticsRow
            Dim DefAboutHKBStatsRow2 As New TableRow
            DefVariableStatisticsTable.Controls.Add(DefAboutHKBStatsRow2)

            'This Defines the StatisticsCell
            Dim DefLandingsPerMonthMsgCell As New TableCell
            With DefLandingsPerMonthMsgCell
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Landings / Month:"
            End With
            DefAboutHKBStatsRow2.Controls.Add(DefLandingsPerMonthMsgCell)

            'This Defines the StatisticsCell
            Dim DefStatisticsResultCell As New TableCell
            With DefStatisticsResultCell
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            DefAboutHKBStatsRow2.Controls.Add(DefStatisticsResultCell)

            ' The label has no Text yet, so the cell stays blank until a value is assigned. Its
            ' color is fixed to Gold, not taken from the TextValue_FontColor property used in the
            ' summary block.
            lbl_Statisitcs_Field = New Label
            With lbl_Statisitcs_Field
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")

            End With
            DefStatisticsResultCell.Controls.Add(lbl_Statisitcs_Field)

            'This Defines the 3rd StatisticsRow
            Dim DefAboutHKBStatsRow3 As New TableRow
            DefVariableStatisticsTable.Controls.Add(DefAboutHKBStatsRow3)

            'This Defines the StatisticsCell
            Dim DefDateMsgCell As New TableCell
            With DefDateMsgCell
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Width, "70%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
                .Text = "Start Date:"
            End With
            DefAboutHKBStatsRow3.Controls.Add(DefDateMsgCell)

            'This Defines the StatisticsCell
            Dim DefDateResultCell As New TableCell
            With DefDateResultCell
                .Style.Add(HtmlTextWriterStyle.Width, "30%")
                .Style.Add(HtmlTextWriterStyle.Height, "16px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                .Style.Add(HtmlTextWriterStyle.Color, Me.Text_FontColor)
            End With
            DefAboutHKBStatsRow3.Controls.Add(DefDateResultCell)

            ' Start-date value label, built like lbl_Statisitcs_Field: Gold, no initial Text,
            ' filled in later through the field.
            lbl_FileDate_Field = New Label
            With lbl_FileDate_Field
                .CssClass = Me.CssStyle_Text
                .Style.Add(HtmlTextWriterStyle.Color, "Gold")
            End With
            DefDateResultCell.Controls.Add(lbl_FileDate_Field)



        End Sub
#End Region


    End Class

End Namespace
