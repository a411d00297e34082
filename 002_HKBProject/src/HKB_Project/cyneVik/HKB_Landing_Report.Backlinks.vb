Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik

    Partial Public Class HKB_Landing_Report
        Inherits System.Web.UI.WebControls.WebControl

        ''' <summary>
        ''' Builds the server-side controls for two parts of a landing report on this web control: a
        ''' scrollable "7 Day Past Landing Journel" frame with a title row and a help icon, and a
        ''' backlink listing grouped into collapsible day folders. The backlink routine asks an
        ''' HKB_Landings_Backlinks_Report for a record count and sizes an array from it. The same
        ''' object then fills that array for the current request host, and the routine walks the
        ''' records in array order, opening a new folder whenever a record's weekday differs from
        ''' the one before it. Each folder keeps its records in a panel that renders hidden, and the
        ''' folder's header label and arrow image call the client function
        ''' expand_LJR_BLR_FolderContainer with that panel's id to show or hide it. Referrer links
        ''' get a target only when is_Web_Url accepts the raw referrer. The field below is created
        ''' by the journal routine, so it is Nothing until that routine has run.
        ''' </summary>
        Private td_LJR_7Day_Record_Container As TableCell  ' The table cell where the actual reccords are shown (from each day selectedf rom the list)

        ''' <summary>
        ''' Created anew by module_HKB_Report_LandingJournel_7Day and attached to
        ''' td_HKB_Report_Container_Data_Container, so it only refers to a rendered panel after that
        ''' routine runs.
        ''' </summary>
        Private panel_Report_LandingJournel_7Day As Panel  ' The pannel of the entire report - landing Journal

#Region "      Landing Report -  Backlink Data"
        ''' <summary>
        ''' Renders one folder per run of same-weekday records. The records must arrive already
        ''' sorted, because grouping only compares each shown record with the previous shown one. It
        ''' depends on td_LJR_BLR_Report_Container and on the CssStyle_* and *_FontColor members of
        ''' the class.
        ''' </summary>
        Private Sub generate_HKB_Report_Backlinks_7Days()

            Dim lb_Row As String  ' background color of the odd rows
            Dim ls_Row As String  ' background color of the even rows

            Dim hkb_Landing_Report_Object As HKB_Landings_Backlinks_Report

            Dim lstruct_Backlinks() As structure_Backlinks   ' pull the important values from the table _landing-_Journel

            Dim current_Host As String  ' the host / domain where This entire project is running

            Dim ls_ClientScriptRunTime_Key As String

            Dim rtnRows_Backlink As Integer

            ' Compared with each record's weekday to decide whether a new folder is needed; its
            ' starting value is set below.
            Dim li_PreviousDay As Integer   ' the day of the week of the last folder created
            Dim li_LastDay As Integer      ' indicates the latest day

            Dim li_totalCount_BackLink As Integer

            Dim lcs As System.Web.UI.ClientScriptManager = Page.ClientScript

            Dim lTObject As System.Type = Me.GetType()
            Dim ls_DayOfWeek As String  ' Name of the day 

            '------------------------------------------------
            'Getting the current host or domain where the software is currently running
            '------------------------------------------------        
            current_Host = System.Web.HttpContext.Current.Request.Url.Host.ToUpper

            ls_ClientScriptRunTime_Key = Nothing

            ls_Row = "rgb(50,50,50)"
            lb_Row = "Black"

            li_LastDay = 0

            ls_DayOfWeek = Nothing
            ' -1 can never equal a DayOfWeek value (0 to 6), so the first shown record always
            ' opens a folder and sets the record panel before anything is added to it.
            li_PreviousDay = -1


            hkb_Landing_Report_Object = New HKB_Landings_Backlinks_Report

            ' The count is used only to size the array and is passed on to the fill call.
            li_totalCount_BackLink = hkb_Landing_Report_Object.get_Report_Website_Backlinks_Count

            ' ReDim takes an upper bound, not a length, so a count of 5 gives 6 slots (0 to 5).
            ' Any slot left with a Nothing LandingPage is passed over by the check inside the
            ' loop.
            ReDim lstruct_Backlinks(li_totalCount_BackLink)

            ' The host is passed upper-cased, as read above. The loop reads its rows back from
            ' lstruct_Backlinks.
            rtnRows_Backlink = hkb_Landing_Report_Object.create_Report_Website_Backlinks(lstruct_Backlinks, li_totalCount_BackLink, current_Host)

            ' Declared outside the loop so it persists across iterations. It is replaced only when
            ' a new day folder opens, so every later record with the same weekday is appended to
            ' the same panel.
            Dim _panel_Report_LandingJournel_7Day_RecordContainer As Panel  ' Each day that a record is grouped one of these panels is created
            Dim _lastTable_LJR_Record_Container As Table ' Each of record data is in its own table which the panel will contain


            '----------------------------------------
            'Creating the tables with the data loaded into the table cells
            '----------------------------------------

            For ll_LoopCounter As Integer = 0 To lstruct_Backlinks.Length - 1


                ' NOTE:  The data is expected to load in order from oldest date to newest date

                If lstruct_Backlinks(ll_LoopCounter).LandingPage Is Nothing = False Then

                    'give each landing page a landing page record

                    li_LastDay = CInt(lstruct_Backlinks(ll_LoopCounter).DateLanded.DayOfWeek) 'give the day in reference to the day of the week it was

                    ' The explicit mapping gives English day names whatever the current culture.
                    ' All seven DayOfWeek values are covered, so ls_DayOfWeek is always set for a
                    ' shown record.
                    Select Case li_LastDay
                        Case 0
                            ls_DayOfWeek = "Sunday"
                        Case 1
                            ls_DayOfWeek = "Monday"

                        Case 2
                            ls_DayOfWeek = "Tuesday"

                        Case 3
                            ls_DayOfWeek = "Wednesday"

                        Case 4
                            ls_DayOfWeek = "Thursday"

                        Case 5
                            ls_DayOfWeek = "Friday"

                        Case 6
                            ls_DayOfWeek = "Saturday"
                    End Select


                    '-------------------------------------------
                    'Creating the Folder that keeps all the data concealed with a day inclosure
                    '-------------------------------------------

                    If (li_PreviousDay <> li_LastDay) Then

                        ' Only the weekday of the immediately preceding shown record matters.
                        ' Monday, Monday, Tuesday gives two folders, while Monday, Tuesday, Monday
                        ' gives three.
                        li_PreviousDay = li_LastDay

                        ' One table per folder, holding a header row, a 5px spacer row and a row
                        ' whose cell carries the hidden record panel.
                        _lastTable_LJR_Record_Container = New Table

                        With _lastTable_LJR_Record_Container
                            .CellSpacing = 0
                            .CellPadding = 0
                            .Style.Add(HtmlTextWriterStyle.Width, "625px")

                            .Attributes.Add("border", "0")

                        End With


                        ' Folders are appended in the order they are opened, so they appear in the
                        ' same order as the records.
                        td_LJR_BLR_Report_Container.Controls.Add(_lastTable_LJR_Record_Container)

                        Dim _FOLDER_ROW_HEADER_TITLE As TableRow = New TableRow

                        _lastTable_LJR_Record_Container.Controls.Add(_FOLDER_ROW_HEADER_TITLE)

                        Dim _FOLDER_CELL_HEADER_TITLE As TableCell = New TableCell

                        With _FOLDER_CELL_HEADER_TITLE

                            ' The suffix is the array index of the record that opened the folder.
                            ' A folder started at record 3 uses "_3" in all of its ids, and since
                            ' each index opens at most one folder, the ids are distinct between
                            ' folders.
                            .Attributes.Add("id", "td_LJR_BLR_DayName_Folder_Field_" & ll_LoopCounter.ToString)
                            .Style.Add(HtmlTextWriterStyle.Height, "32px")
                            .Style.Add(HtmlTextWriterStyle.Width, "90%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With

                        _FOLDER_ROW_HEADER_TITLE.Controls.Add(_FOLDER_CELL_HEADER_TITLE)

                        Dim _FOLDER_LABEL_HEADER_NAME As Label = New Label

                        With _FOLDER_LABEL_HEADER_NAME
                            ' Prefixing with the control's own ID keeps labels distinct when more
                            ' than one instance of the control is on the page.
                            .ID = Me.ID & "_lbl_LJR_BLR_DayName_Folder_Field_" & ll_LoopCounter.ToString
                            .CssClass = CssStyle_PageLinks
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                            ' Shows the English weekday followed by the full month name, a
                            ' two-digit day and a four-digit year, taken from the record that
                            ' opened the folder.
                            .Text = (ls_DayOfWeek & " - " & lstruct_Backlinks(ll_LoopCounter).DateLanded.ToString("MMMM dd, yyyy"))
                            ' The two string arguments must match exactly the raw id attributes
                            ' given to the record panel and the "Open" label below; the third
                            ' argument is the folder index.
                            .Attributes.Add("onclick", "expand_LJR_BLR_FolderContainer('_panel_LJR_BLR_DayName_Folder_Container_" & ll_LoopCounter.ToString & "', '_lbl_LJR_BLR_DayName_Expand_" & ll_LoopCounter.ToString & "', " & ll_LoopCounter.ToString & ");")
                            .ToolTip = "Click to show or hide these records"
                        End With

                        _FOLDER_CELL_HEADER_TITLE.Controls.Add(_FOLDER_LABEL_HEADER_NAME)

                        Dim _FOLDER_CELL_EXPAND_SIGN As TableCell = New TableCell

                        With _FOLDER_CELL_EXPAND_SIGN
                            .Attributes.Add("id", "td_LJR_BLR_DayName_Folder_Expand_" & ll_LoopCounter.ToString)
                            .Style.Add(HtmlTextWriterStyle.Height, "32px")
                            .Style.Add(HtmlTextWriterStyle.Width, "10%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                            .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")
                            .VerticalAlign = VerticalAlign.Middle
                        End With

                        _FOLDER_ROW_HEADER_TITLE.Controls.Add(_FOLDER_CELL_EXPAND_SIGN)

                        Dim _FOLDER_LABEL_EXPAND As Label = New Label

                        With _FOLDER_LABEL_EXPAND
                            ' Set as a plain attribute rather than through ID, so the rendered id
                            ' is exactly the string the onclick handlers pass to the client
                            ' function.
                            .Attributes.Add("id", "_lbl_LJR_BLR_DayName_Expand_" & ll_LoopCounter.ToString)
                            .CssClass = "_expandText"
                            .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                            .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                            .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                            .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                            ' "Open" matches the initial hidden state of the record panel.
                            .Text = "Open"
                        End With

                        _FOLDER_CELL_EXPAND_SIGN.Controls.Add(_FOLDER_LABEL_EXPAND)

                        Dim _FOLDER_IMAGE_PNG_EXPAND As Image = New Image

                        With _FOLDER_IMAGE_PNG_EXPAND
                            .ID = Me.ID & "_ib_LJR_BLR_DayName_Folder_Expand_" & ll_LoopCounter.ToString
                            .CssClass = "_expandImage"
                            .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                            .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")
                            ' The URL is resolved through ClientScriptManager, so a resource with
                            ' this exact name must be embedded in the assembly that defines the
                            ' control's type.
                            .ImageUrl = lcs.GetWebResourceUrl(lTObject, "HKB_Project.slide_Down.png")
                            ' Uses the same handler as the header label, so clicking either the
                            ' text or the arrow toggles the same folder.
                            .Attributes.Add("onclick", "expand_LJR_BLR_FolderContainer('_panel_LJR_BLR_DayName_Folder_Container_" & ll_LoopCounter.ToString & "', '_lbl_LJR_BLR_DayName_Expand_" & ll_LoopCounter.ToString & "', " & ll_LoopCounter.ToString & ");")
                            .ToolTip = "Click to show or hide these records"


                        End With

                        _FOLDER_CELL_EXPAND_SIGN.Controls.Add(_FOLDER_IMAGE_PNG_EXPAND)

                        Dim _FOLDER_ROW_BORDER_BOTTOM As TableRow = New TableRow

                        _lastTable_LJR_Record_Container.Controls.Add(_FOLDER_ROW_BORDER_BOTTOM)

                        Dim _FOLDER_CELL_BORDER_BOTTOM As TableCell = New TableCell

                        With _FOLDER_CELL_BORDER_BOTTOM

                            ' Spans both header cells so the spacer runs under the title and the
                            ' expand sign.
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.Height, "5px")
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(44,44,44)")

                        End With

                        _FOLDER_ROW_BORDER_BOTTOM.Controls.Add(_FOLDER_CELL_BORDER_BOTTOM)

                        Dim _FOLDER_ROW_CONTAINER As TableRow = New TableRow

                        _lastTable_LJR_Record_Container.Controls.Add(_FOLDER_ROW_CONTAINER)

                        Dim _FOLDER_CELL_CONTAINER As TableCell = New TableCell

                        With _FOLDER_CELL_CONTAINER

                            ' Spans both header columns so the record panel gets the full folder
                            ' width.
                            .ColumnSpan = 2
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                            .VerticalAlign = VerticalAlign.Top

                        End With

                        _FOLDER_ROW_CONTAINER.Controls.Add(_FOLDER_CELL_CONTAINER)

                        _panel_Report_LandingJournel_7Day_RecordContainer = New Panel

                        With _panel_Report_LandingJournel_7Day_RecordContainer
                            ' A raw id attribute, for the same reason as the expand label: the
                            ' onclick strings refer to this exact value.
                            .Attributes.Add("id", "_panel_LJR_BLR_DayName_Folder_Container_" & ll_LoopCounter.ToString)
                            .CssClass = "_recordContainer_LJR"
                            .Style.Add(HtmlTextWriterStyle.Width, "100%")
                            ' The folder starts collapsed, and its records stay hidden until the
                            ' client function changes the display.
                            .Style.Add(HtmlTextWriterStyle.Display, "none")

                        End With

                        _FOLDER_CELL_CONTAINER.Controls.Add(_panel_Report_LandingJournel_7Day_RecordContainer)

                    End If


                    ' Each record gets its own three-row table inside the current day panel.
                    Dim _lastTable_RecordContainer_BackLink As Table = New Table

                    With _lastTable_RecordContainer_BackLink
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")

                        .Attributes.Add("border", "0")

                    End With

                    ' Safe to reach only because the sentinel above guarantees that a panel was
                    ' created on the first shown record.
                    _panel_Report_LandingJournel_7Day_RecordContainer.Controls.Add(_lastTable_RecordContainer_BackLink)


                    Dim _lastRow_InverttedRow_relativeTo_lastTable_RecordContainer_BackLink As TableRow = New TableRow

                    _lastTable_RecordContainer_BackLink.Controls.Add(_lastRow_InverttedRow_relativeTo_lastTable_RecordContainer_BackLink)

                    Dim _lastCell_InvertedCell_relativeTo_lastRow_InvertedRow As TableCell = New TableCell

                    With _lastCell_InvertedCell_relativeTo_lastRow_InvertedRow

                        ' With the day-name cell beside it, this span gives the first row three
                        ' columns, matching the three cells of the row below.
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")


                        .VerticalAlign = VerticalAlign.Bottom

                        ' Striping follows the array index, not the position within a folder.
                        ' Index 4 gets rgb(50,50,50) and index 5 gets Black, and skipped slots
                        ' still count, so two shown neighbours can share a colour.
                        If (ll_LoopCounter Mod 2 = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                        End If

                    End With

                    _lastRow_InverttedRow_relativeTo_lastTable_RecordContainer_BackLink.Controls.Add(_lastCell_InvertedCell_relativeTo_lastRow_InvertedRow)

                    Dim _lastHyperLink_LandingPage As HyperLink = New HyperLink

                    With _lastHyperLink_LandingPage
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        ' The tooltip repeats the path so it can still be read if the text is
                        ' clipped.
                        .ToolTip = lstruct_Backlinks(ll_LoopCounter).LandingPage
                        .Text = lstruct_Backlinks(ll_LoopCounter).LandingPage
                        ' No separator is inserted, so the stored LandingPage value supplies
                        ' everything that follows the lower-cased host, and the scheme is always
                        ' http.
                        .NavigateUrl = "http://" & current_Host.ToLower & lstruct_Backlinks(ll_LoopCounter).LandingPage
                        .Target = "_Blank"


                    End With


                    _lastCell_InvertedCell_relativeTo_lastRow_InvertedRow.Controls.Add(_lastHyperLink_LandingPage)

                    Dim _lastCell_Cell_relativeTo_lastRow_InvertedRow As TableCell = New TableCell

                    With _lastCell_Cell_relativeTo_lastRow_InvertedRow

                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")

                        .VerticalAlign = VerticalAlign.Bottom

                        If (ll_LoopCounter Mod 2 = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                        End If

                    End With

                    _lastRow_InverttedRow_relativeTo_lastTable_RecordContainer_BackLink.Controls.Add(_lastCell_Cell_relativeTo_lastRow_InvertedRow)

                    Dim _lastRecord_DayNameLabel As Label = New Label

                    With _lastRecord_DayNameLabel
                        .CssClass = CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        ' The weekday is repeated on every record as well as in the folder header.
                        .Text = ls_DayOfWeek
                    End With

                    _lastCell_Cell_relativeTo_lastRow_InvertedRow.Controls.Add(_lastRecord_DayNameLabel)


                    Dim _LastTable_RecordContainer_Row0_DateStamp_Data As TableRow = New TableRow

                    _lastTable_RecordContainer_BackLink.Controls.Add(_LastTable_RecordContainer_Row0_DateStamp_Data)

                    '-------------------------------------------------------------------------
                    'Creating the Data fields that display the date stamp date started
                    '-------------------------------------------------------------------------
                    Dim _LastTable_RecordContainer_Row0_DateStampData_Cell As TableCell = New TableCell

                    _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.Height, "26px")
                    ' The three cells of this row use widths of 30%, 50% and 20%, which total
                    ' 100%.
                    _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.Width, "30%")
                    _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

                    _LastTable_RecordContainer_Row0_DateStampData_Cell.VerticalAlign = VerticalAlign.Middle

                    If (ll_LoopCounter Mod 2 = 0) Then
                        _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                    Else
                        _LastTable_RecordContainer_Row0_DateStampData_Cell.Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                    End If

                    _LastTable_RecordContainer_Row0_DateStamp_Data.Controls.Add(_LastTable_RecordContainer_Row0_DateStampData_Cell)

                    Dim _LastTable_RecordContainer_Row0_DateStampStartedData_Label As Label = New Label

                    With _LastTable_RecordContainer_Row0_DateStampStartedData_Label
                        .CssClass = CssStyle_Text
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        ' The date comes from DateLanded and the time from TimeLanded, each in the
                        ' current culture's short pattern, joined by " | ".
                        .Text = lstruct_Backlinks(ll_LoopCounter).DateLanded.ToShortDateString & " | " & lstruct_Backlinks(ll_LoopCounter).TimeLanded.ToShortTimeString
                    End With

                    _LastTable_RecordContainer_Row0_DateStampData_Cell.Controls.Add(_LastTable_RecordContainer_Row0_DateStampStartedData_Label)

                    '-------------------------------------------------------------------------
                    'Creating the Backlink Website Field
                    '-------------------------------------------------------------------------
                    Dim _LastTable_RecordContainer_Row0_WebsiteData As TableCell = New TableCell

                    With _LastTable_RecordContainer_Row0_WebsiteData
                        .Style.Add(HtmlTextWriterStyle.Height, "26px")
                        .Style.Add(HtmlTextWriterStyle.Width, "50%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")


                        .VerticalAlign = VerticalAlign.Middle

                        If (ll_LoopCounter Mod 2 = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                        End If

                    End With

                    _LastTable_RecordContainer_Row0_DateStamp_Data.Controls.Add(_LastTable_RecordContainer_Row0_WebsiteData)

                    Dim _LastTable_RecordContainer_Row0_WebsiteData_Label As Label = New Label

                    With _LastTable_RecordContainer_Row0_WebsiteData_Label
                        .CssClass = CssStyle_LabelText
                        .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        ' The backlink website is wrapped in square brackets.
                        .Text = "[" & lstruct_Backlinks(ll_LoopCounter).BackLink_Website & "]"

                    End With

                    _LastTable_RecordContainer_Row0_WebsiteData.Controls.Add(_LastTable_RecordContainer_Row0_WebsiteData_Label)

                    '-------------------------------------------------------------------------
                    'Creating the Data field that displays the source IP Address
                    '-------------------------------------------------------------------------
                    Dim _LastTable_RecordContainer_Row1_IPAddress_Data As TableCell = New TableCell


                    With _LastTable_RecordContainer_Row1_IPAddress_Data

                        .Style.Add(HtmlTextWriterStyle.Height, "28px")
                        .Style.Add(HtmlTextWriterStyle.Width, "20%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                        .VerticalAlign = VerticalAlign.Middle

                        If (ll_LoopCounter Mod 2 = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                        End If

                    End With

                    _LastTable_RecordContainer_Row0_DateStamp_Data.Controls.Add(_LastTable_RecordContainer_Row1_IPAddress_Data)

                    Dim _LastTable_RecordContainer_Row1_IPAddress_Data_From_Hyperlink As HyperLink = New HyperLink

                    With _LastTable_RecordContainer_Row1_IPAddress_Data_From_Hyperlink
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
                        .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                        .Text = lstruct_Backlinks(ll_LoopCounter).SourceIPADdress
                        ' The IP is URL-encoded before it goes into the query string, so
                        ' characters such as ':' in an IPv6 address keep the query intact.
                        .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(lstruct_Backlinks(ll_LoopCounter).SourceIPADdress)
                        .Target = "_Blank"
                    End With

                    _LastTable_RecordContainer_Row1_IPAddress_Data.Controls.Add(_LastTable_RecordContainer_Row1_IPAddress_Data_From_Hyperlink)


                    '-------------------------------------------------------------------------
                    'Create the Referring site Row
                    '-------------------------------------------------------------------------
                    Dim _LastTable_RecordContainer_Row2_ReferrerSite_Data As TableRow = New TableRow

                    _lastTable_RecordContainer_BackLink.Controls.Add(_LastTable_RecordContainer_Row2_ReferrerSite_Data)

                    Dim _LastTable_RecordContainer_Row2_ReferrerSite_Data_Cell As TableCell = New TableCell

                    With _LastTable_RecordContainer_Row2_ReferrerSite_Data_Cell

                        ' Spans all three columns of the row above, and the bottom border
                        ' separates this record from the next.
                        .ColumnSpan = 3
                        .Style.Add(HtmlTextWriterStyle.Height, "22px")
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                        .Style.Add("border-bottom", "solid 1px #333333")

                        .VerticalAlign = VerticalAlign.Top

                        If (ll_LoopCounter Mod 2 = 0) Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, ls_Row)
                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, lb_Row)
                        End If

                    End With

                    _LastTable_RecordContainer_Row2_ReferrerSite_Data.Controls.Add(_LastTable_RecordContainer_Row2_ReferrerSite_Data_Cell)

                    Dim _LastTable_RecordContainer_Row2_ReferrerSite_ReferrerSite_HyperLink As HyperLink = New HyperLink

                    With _LastTable_RecordContainer_Row2_ReferrerSite_ReferrerSite_HyperLink
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' The visible text comes from ecl_Refferer and is HTML-encoded. The link
                        ' target, if any, comes from raw_Referrer.
                        .Text = HttpUtility.HtmlEncode(lstruct_Backlinks(ll_LoopCounter).Referrer.ecl_Refferer)
                        ' When the raw referrer is not an absolute http or https address,
                        ' NavigateUrl stays empty, so the anchor renders without an href and the
                        ' text cannot be clicked.
                        If is_Web_Url(lstruct_Backlinks(ll_LoopCounter).Referrer.raw_Referrer) Then
                            .NavigateUrl = lstruct_Backlinks(ll_LoopCounter).Referrer.raw_Referrer
                        End If
                        .Target = "_blank"

                    End With

                    _LastTable_RecordContainer_Row2_ReferrerSite_Data_Cell.Controls.Add(_LastTable_RecordContainer_Row2_ReferrerSite_ReferrerSite_HyperLink)

                End If

            Next

        End Sub

#End Region


        Private Shared Function is_Web_Url(ByVal url As String) As Boolean
            Dim lUri As Uri = Nothing
            If String.IsNullOrEmpty(url) Then Return False
            If Not Uri.TryCreate(url.Trim(), UriKind.Absolute, lUri) Then Return False
            Return lUri.Scheme = Uri.UriSchemeHttp OrElse lUri.Scheme = Uri.UriSchemeHttps
        End Function

#Region "-------------------- module_HKB_Report_LandingJournel_7Day -----------------"
        ''' <summary>
        ''' Builds the outer journal frame: a scrolling panel holding a table with a title row and a
        ''' record row. It must run before anything adds to td_LJR_7Day_Record_Container, which it
        ''' creates.
        ''' </summary>
        Private Sub module_HKB_Report_LandingJournel_7Day()

            Dim lcs As System.Web.UI.ClientScriptManager = Page.ClientScript

            Dim lTObject As System.Type = Me.GetType()

            Dim current_Host As String  ' the host / domain where This entire project is running

            '------------------------------------------------
            'Getting the current host or domain where the software is currently running
            '------------------------------------------------        
            current_Host = System.Web.HttpContext.Current.Request.Url.Host.ToUpper

            ' A new panel is made on every call, replacing whatever the field held before.
            panel_Report_LandingJournel_7Day = New Panel
            With panel_Report_LandingJournel_7Day
                .Style.Add(HtmlTextWriterStyle.Height, "800px")
                .Style.Add(HtmlTextWriterStyle.Width, "650px")
                .Style.Add(HtmlTextWriterStyle.Margin, "auto 0px")
                ' The fixed 800px height with a vertical scrollbar keeps long lists inside the
                ' frame instead of stretching the page.
                .ScrollBars = ScrollBars.Vertical
                .Visible = True

            End With

            ' The frame is attached before its children are built, and the children are added to
            ' the frame afterwards.
            td_HKB_Report_Container_Data_Container.Controls.Add(panel_Report_LandingJournel_7Day)

            '--------------------------------------
            'Creating the Label where the Title is displayed and the Image Button with the help popup 
            '--------------------------------------

            Dim _MainTable_LandingPage_JournelReport As Table = New Table

            With _MainTable_LandingPage_JournelReport
                .CellPadding = 0
                .CellSpacing = 0
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.PaddingTop, "10px")
                .Attributes.Add("border", "0")
            End With

            panel_Report_LandingJournel_7Day.Controls.Add(_MainTable_LandingPage_JournelReport)

            Dim _MainTable_LandingPage_JournelReport_Row2 As TableRow = New TableRow

            _MainTable_LandingPage_JournelReport.Controls.Add(_MainTable_LandingPage_JournelReport_Row2)

            Dim _MainTable_LJR_Row2_CellSpectrum_LandingPage_Title As TableCell = New TableCell

            With _MainTable_LJR_Row2_CellSpectrum_LandingPage_Title
                ' Spans four columns; the record cell below uses the same span.
                .ColumnSpan = 4
                .Style.Add(HtmlTextWriterStyle.Height, "32px")
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(44,44,44)")

                .VerticalAlign = VerticalAlign.Middle
            End With

            _MainTable_LandingPage_JournelReport_Row2.Controls.Add(_MainTable_LJR_Row2_CellSpectrum_LandingPage_Title)


            Dim _MainTable_LJR_Row2_Label_LandingPage_Title As Label = New Label

            With _MainTable_LJR_Row2_Label_LandingPage_Title

                .CssClass = CssStyle_Text
                ' Label text is emitted as markup, so the two &nbsp; entities render as
                ' non-breaking spaces and set the gap before the help icon.
                .Text = "7 Day Past Landing Journel&nbsp;&nbsp;"
                .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)

            End With

            _MainTable_LJR_Row2_CellSpectrum_LandingPage_Title.Controls.Add(_MainTable_LJR_Row2_Label_LandingPage_Title)

            Dim _MainTable_LJR_Row2_ImageButton_PopUp_Info_LandingPageJournel As Image = New Image

            With _MainTable_LJR_Row2_ImageButton_PopUp_Info_LandingPageJournel
                ' Derived from the control's ID, so the icon id differs between instances of the
                ' control.
                .ID = Me.ID & "_" & "Landing_Journel_HelpIcon"
                ' Resolved the same way as the folder arrow, so this resource name must also be
                ' embedded in the assembly of the control's type.
                .ImageUrl = lcs.GetWebResourceUrl(lTObject, "HKB_Project.ib_Help_26.png")
                .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")
                .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
            End With

            _MainTable_LJR_Row2_CellSpectrum_LandingPage_Title.Controls.Add(_MainTable_LJR_Row2_ImageButton_PopUp_Info_LandingPageJournel)

            '---------------------------------------------------------------
            'Creating the Holding Tables for the 7 Day Landing Page Journel Records
            '---------------------------------------------------------------

            Dim _MainTable_LandingPage_JournelReport_Row3 As TableRow = New TableRow

            _MainTable_LandingPage_JournelReport.Controls.Add(_MainTable_LandingPage_JournelReport_Row3)

            ' Assigned only here, which is why the field is Nothing until this routine runs;
            ' anything added to it afterwards renders under the title row.
            td_LJR_7Day_Record_Container = New TableCell

            With td_LJR_7Day_Record_Container
                .ColumnSpan = 4
                .Style.Add(HtmlTextWriterStyle.Width, "625px")
                .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                .VerticalAlign = VerticalAlign.Top
            End With

            _MainTable_LandingPage_JournelReport_Row3.Controls.Add(td_LJR_7Day_Record_Container)

        End Sub
#End Region

    End Class

End Namespace
