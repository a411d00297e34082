' Builds the landing journal for this web control as nested ASP.NET server controls, and also
' builds a hidden splash overlay. generate_HKB_Report_LandingJournel_7Day asks
' HKB_Landings_Landings_Report for a record count and has it fill an array sized from that count
' for the current host. It then walks the array in order, opening a collapsible day group whenever
' the weekday changes and adding a three-row record table into that group's hidden panel. Each
' landing page address passes through get_Link_Url before it becomes a hyperlink target.
' module_HKB_SplashScreen adds a translucent full-page layer with a splash panel above it and
' keeps the status label in lbl_SplashStatus. Toggling a group on the client relies on the ids
' built here matching the string arguments written into the onclick handlers.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HKB_Project.cyneVik
Partial Public Class HKB_Landing_Report
    Inherits WebControl

#Region "Screen Items (Constructor)"

    ''' <summary>
    ''' Status label of the splash panel, held at class level so it outlives
    ''' module_HKB_SplashScreen; it stays Nothing until that method has run.
    ''' </summary>
    Dim lbl_SplashStatus As Label
#End Region


    ''' <summary>
    ''' Appends one table per day group to td_LJR_7Day_Record_Container and fills each group's panel
    ''' with one small table per record. A new group opens only when a record's weekday differs from
    ''' that of the previous kept record. Grouping therefore follows adjacency: two records on the
    ''' same weekday that are not next to each other in the array end up in separate groups.
    ''' </summary>
    Private Sub generate_HKB_Report_LandingJournel_7Day()
        ' Used only to resolve the embedded arrow image URL for each group header.
        Dim m_CS As ClientScriptManager = Page.ClientScript

        'initiate 7 days of record buildout on intial load
        Dim m_Index_DayOfWeek_Prev As Integer

        'this is used to capture the 7Day Web Landing Report 
        Dim m_HKB_SevenDayWebLandingReport_Obj As HKB_Landings_Landings_Report

        'this is used to determine the rowcount of the results
        Dim m_Landings_Data_Rowcount As Integer

        'this is used to capture to data from the source datatable on a row by row basis
        Dim m_Landing_Rec() As structure_Landings

        ' Receives the return value of create_Report_Website_Landings; the loop below walks the
        ' whole array regardless of this value.
        Dim m_intRowCount_Landing_Initial As Integer

        Dim m_HKB_Project_Website_URL As String
        ' Panel of the most recently opened day group; each new group replaces it, and every
        ' record table is added to whichever panel it holds at that moment.
        Dim m_Panel As Panel = Nothing

        ' Embedded web resources are looked up through this runtime type, so they resolve against
        ' the assembly that defines the control.
        Dim m_RecordControl_Type As Type = Me.GetType

        ' Host name of the current request, upper-cased, which is handed to the report call
        ' together with the array and the count.
        m_HKB_Project_Website_URL = System.Web.HttpContext.Current.Request.Url.Host.ToUpper

        Dim m_Hash As String = Nothing
        ' Stripe colours by array index: even indexes get m_Color_Black, which is rgb(44,44,44),
        ' and odd indexes get m_Color_White, which is rgb(0,0,0).
        Dim m_Color_Black As String = "rgb(44,44,44)"
        Dim m_Color_White As String = "rgb(0,0,0)"


        ' Holds DayOfWeek as an integer, 0 for Sunday through 6 for Saturday, and the matching
        ' English name used in the header and record labels.
        Dim m_DayOfWeek_Index As Integer = 0
        Dim m_DayOfWeek_Name As String = Nothing


        'cycle through each record in the data on file
        m_Index_DayOfWeek_Prev = -1

        'create the instance of the web landing report record
        m_HKB_SevenDayWebLandingReport_Obj = New HKB_Landings_Landings_Report

        'get the count of the landing records for the selected reporting dates range
        m_Landings_Data_Rowcount = m_HKB_SevenDayWebLandingReport_Obj.get_Report_Website_Landings_Count()

        'create a dataSet to hold all the landing records which will be examined
        ReDim m_Landing_Rec(0 To m_Landings_Data_Rowcount)

        'create the various records on file
        m_intRowCount_Landing_Initial = m_HKB_SevenDayWebLandingReport_Obj.create_Report_Website_Landings(m_Landing_Rec, m_Landings_Data_Rowcount, m_HKB_Project_Website_URL)

        'load the data from the reports table, 
        For m_Landing_Index = 0 To m_Landing_Rec.Length - 1 Step 1
            ' Any slot whose m_LandingPage is Nothing produces no output at all, neither a group
            ' nor a record; the array was sized 0 To count, one slot more than the count.
            If m_Landing_Rec(m_Landing_Index).m_LandingPage IsNot Nothing Then


                ' DayOfWeek converts to its integer value, and the Select below covers every value
                ' from 0 to 6, so m_DayOfWeek_Name is always set before use.
                m_DayOfWeek_Index = m_Landing_Rec(m_Landing_Index).m_DateLanded.DayOfWeek
                Select Case m_DayOfWeek_Index
                    Case 0
                        m_DayOfWeek_Name = "Sunday"
                    Case 1
                        m_DayOfWeek_Name = "Monday"
                    Case 2
                        m_DayOfWeek_Name = "Tuesday"
                    Case 3
                        m_DayOfWeek_Name = "Wednesday"
                    Case 4
                        m_DayOfWeek_Name = "Thursday"
                    Case 5
                        m_DayOfWeek_Name = "Friday"
                    Case 6
                        m_DayOfWeek_Name = "Saturday"

                End Select


                'force the accounting by day of week record tab generation
                'and syncronize the dates of the landings records by day of week
                If m_Index_DayOfWeek_Prev <> m_DayOfWeek_Index Then
                    ' m_Index_DayOfWeek_Prev starts at -1, so the first kept record always opens a
                    ' group and m_Panel is assigned before any record table needs it. Example:
                    ' weekdays 1, 1, 2 at indexes 0, 1, 2 give a group suffixed _0 that holds
                    ' records 0 and 1, then a group suffixed _2 that holds record 2.
                    m_Index_DayOfWeek_Prev = m_DayOfWeek_Index

                    'create the table to attach the landing record for this date group
                    Dim m_HKB_Landing_Records_DayNames As New Table
                    ' Group tables are 625px wide, the same width as the record tables nested
                    ' inside their panels.
                    With m_HKB_Landing_Records_DayNames
                        .CellSpacing = 0
                        .CellPadding = 0
                        .Style.Add(HtmlTextWriterStyle.Width, "625px")
                        .Attributes.Add("border", "0")

                    End With
                    ' Groups are appended in array order, so they appear in the order the report
                    ' call placed the records.
                    td_LJR_7Day_Record_Container.Controls.Add(m_HKB_Landing_Records_DayNames)


                    'add the DayName Folder Tab to the table record
                    '[row] ========================================================================
                    Dim m_HKB_Landing_Record_Folder_TB_TR_01 As New TableRow
                    ' First row of the group table is the clickable header, with a 90% title cell
                    ' and a 10% expand cell.
                    m_HKB_Landing_Records_DayNames.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_01)

                    'add the HKB HyLandingperlink to the document for display
                    Dim m_HKB_Landing_Record_Folder_TB_TR_01_TC_01 As New TableCell
                    With m_HKB_Landing_Record_Folder_TB_TR_01_TC_01
                        ' Every id in a group uses the index of the group's first record as its
                        ' suffix, which keeps the ids unique because each index can open at most
                        ' one group.
                        .Attributes.Add("id", "td_LJR_DayName_Folder_Field_" & m_Landing_Index.ToString)
                        .Style.Add(HtmlTextWriterStyle.Height, "32px")
                        .Style.Add(HtmlTextWriterStyle.Width, "90%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")

                        .VerticalAlign = VerticalAlign.Middle

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_01.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_01_TC_01)

                    Dim m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_01 As New Label
                    With m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_01
                        ' The server ID is prefixed with this control's ID, so two instances of
                        ' the control on one page do not collide.
                        .ID = Me.ID & "_lbl_LJR_DayName_Folder_Field_" & m_Landing_Index.ToString
                        .CssClass = CssStyle_PageLinks
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "bold")
                        .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                        ' Header text is the weekday name followed by the landing date, formatted
                        ' with the full month name, a two-digit day and a four-digit year.
                        .Text = m_DayOfWeek_Name & " - " & m_Landing_Rec(m_Landing_Index).m_DateLanded.ToString("MMMM dd, yyyy")
                        ' The arguments are the panel id, the expand label id and the index. These
                        ' strings must stay identical to the id attributes set on the hidden panel
                        ' and on the Open label below, or the handler receives ids that no element
                        ' carries.
                        .Attributes.Add("onclick", "expand_LJR_FolderContainer('_panel_LJR_DayName_Folder_Container_" & m_Landing_Index.ToString & "', '_lbl_LJR_DayName_Expand_" & m_Landing_Index.ToString & "', " & m_Landing_Index.ToString & ");")
                        .ToolTip = "Click to show or hide these records"
                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_01_TC_01.Controls.Add(m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_01)

                    'add the expand the DayName Folder's contents
                    'and expand the DayName Folder's contents
                    Dim m_HKB_Landing_Record_Folder_TB_TR_01_TC_02 As New TableCell
                    ' Right-hand header cell that holds the Open text and the arrow image.
                    With m_HKB_Landing_Record_Folder_TB_TR_01_TC_02
                        .Attributes.Add("id", "td_LJR_DayName_Folder_Expand_" & m_Landing_Index.ToString)
                        .Style.Add(HtmlTextWriterStyle.Height, "32px")
                        .Style.Add(HtmlTextWriterStyle.Width, "10%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                        .Style.Add(HtmlTextWriterStyle.PaddingRight, "5px")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(60,60,60)")

                        .VerticalAlign = VerticalAlign.Middle
                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_01.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_01_TC_02)


                    Dim m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_06 As New Label
                    With m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_06
                        ' Set as a raw id attribute so the rendered id is exactly the second
                        ' argument passed by this group's onclick handlers.
                        .Attributes.Add("id", "_lbl_LJR_DayName_Expand_" & m_Landing_Index.ToString)
                        .CssClass = "_expandText"
                        .Style.Add(HtmlTextWriterStyle.FontFamily, "Arial, Helvetica, sans-serif")
                        .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                        .Style.Add(HtmlTextWriterStyle.FontSize, "0.7em")
                        .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                        ' Initial caption while the group panel is collapsed.
                        .Text = "Open"

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_01_TC_02.Controls.Add(m_lbl_HKB_Landing_Record_Folder_TB_TR_01_TC_06)

                    Dim m_ib_HKB_Landing_Record_Folder_TB_TR_01_TC_02 As New Image()
                    With m_ib_HKB_Landing_Record_Folder_TB_TR_01_TC_02
                        .ID = Me.ID & "_ib_LJR_DayName_Folder_Expand_" & m_Landing_Index.ToString
                        .CssClass = "_expandImage"
                        .Style.Add(HtmlTextWriterStyle.Cursor, "pointer")
                        .Style.Add(HtmlTextWriterStyle.VerticalAlign, "middle")
                        .Style.Add(HtmlTextWriterStyle.PaddingLeft, "2px")

                        ' The arrow image is served from the embedded resource
                        ' HKB_Project.slide_Down.png. It carries the same onclick as the header
                        ' label, so clicking either one toggles the group.
                        .ImageUrl = m_CS.GetWebResourceUrl(m_RecordControl_Type, "HKB_Project.slide_Down.png")
                        .Attributes.Add("onclick", "expand_LJR_FolderContainer('_panel_LJR_DayName_Folder_Container_" & m_Landing_Index.ToString & "', '_lbl_LJR_DayName_Expand_" & m_Landing_Index.ToString & "', " & m_Landing_Index.ToString & ");")
                        .ToolTip = "Click to show or hide these records"

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_01_TC_02.Controls.Add(m_ib_HKB_Landing_Record_Folder_TB_TR_01_TC_02)


                    'create the DayName Folder Sub Divider Tab
                    '[row] ========================================================================
                    Dim m_HKB_Landing_Record_Folder_TB_TR_02 As New TableRow
                    ' Second row is a plain separator between the header and the collapsible
                    ' content.
                    m_HKB_Landing_Records_DayNames.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_02)

                    Dim m_HKB_Landing_Record_Folder_TB_TR_02_TC_01 As New TableCell
                    With m_HKB_Landing_Record_Folder_TB_TR_02_TC_01
                        ' Spans both header columns so the 5px dark bar runs across the full width
                        ' of the table.
                        .ColumnSpan = 2


                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.Height, "5px")
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(44,44,44)")

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_02.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_02_TC_01)


                    'create the DayName Folder Tab
                    '[row] ========================================================================
                    Dim m_HKB_Landing_Record_Folder_TB_TR_03 As New TableRow
                    ' Third row hosts the collapsible panel that receives the record tables.
                    m_HKB_Landing_Records_DayNames.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_03)

                    'add the record expander panel which will contain the record's data
                    'add the expand the DayName Folder's contents
                    Dim m_HKB_Landing_Record_Folder_TB_TR_02_TC_01_P As New TableCell
                    With m_HKB_Landing_Record_Folder_TB_TR_02_TC_01_P
                        ' Spans both columns so the panel can take the full width of the group
                        ' table.
                        .ColumnSpan = 2
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
                        .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
                        .VerticalAlign = VerticalAlign.Top

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_03.Controls.Add(m_HKB_Landing_Record_Folder_TB_TR_02_TC_01_P)

                    ' The panel starts with display none, so a group's records stay collapsed
                    ' until its header is clicked.
                    m_Panel = New Panel()
                    With m_Panel
                        ' The rendered id must match the first argument of the header and image
                        ' onclick handlers for this group.
                        .Attributes.Add("id", "_panel_LJR_DayName_Folder_Container_" & m_Landing_Index.ToString)
                        .CssClass = "_recordContainer_LJR"
                        .Style.Add(HtmlTextWriterStyle.Width, "100%")
                        .Style.Add(HtmlTextWriterStyle.Display, "none")

                    End With
                    m_HKB_Landing_Record_Folder_TB_TR_02_TC_01_P.Controls.Add(m_Panel)

                End If

                'create the table to attach the landing record for this date group
                Dim m_HKB_Landing_Records As New Table
                With m_HKB_Landing_Records
                    .CellSpacing = 0
                    .CellPadding = 0
                    .Style.Add(HtmlTextWriterStyle.Width, "625px")
                    .Attributes.Add("border", "0")

                End With
                ' Added to the current group's panel; because of the first-record rule, m_Panel is
                ' never Nothing here.
                m_Panel.Controls.Add(m_HKB_Landing_Records)


                'add the landing perspective record to the document 
                'add the specific record perspective [row] ========================================================================
                'add the landing page hyperlink to the document for display
                'create the clicker URI link displaying the WEB LANDING PAGE with current page
                'add the HKB HyperLandingperlink to the document for display
                Dim m_HKB_Landings_Record_TB_TR_01 As New TableRow
                ' Each record table has three columns. Row one holds the landing page link across
                ' two columns plus the weekday. Row two holds the date and time, the keyword and
                ' the source address. Row three holds the filtered raw data across two columns
                ' plus the search engine link.
                m_HKB_Landing_Records.Controls.Add(m_HKB_Landings_Record_TB_TR_01)

                Dim m_HKB_Landings_Record_TB_TR_01_TC_00 As New TableCell
                With m_HKB_Landings_Record_TB_TR_01_TC_00
                    .ColumnSpan = 2
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "3px")

                    .VerticalAlign = VerticalAlign.Middle

                    ' Striping follows the array index rather than the position inside the group.
                    ' Skipped slots can therefore leave two visible neighbours with the same
                    ' colour; for example, indexes 2 and 4 around a skipped index 3 are both even.
                    If m_Landing_Index Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                    End If

                End With
                m_HKB_Landings_Record_TB_TR_01.Controls.Add(m_HKB_Landings_Record_TB_TR_01_TC_00)


                Dim m_HKB_Landing_Record_TB_TR_01_TC_00_hlink As New HyperLink
                With m_HKB_Landing_Record_TB_TR_01_TC_00_hlink
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .ToolTip = "Click to go to " & m_Landing_Rec(m_Landing_Index).m_LandingPage
                    ' The visible text is HTML-encoded, while the target goes through
                    ' get_Link_Url; when that returns an empty string, NavigateUrl is empty.
                    .Text = Me.Context.Server.HtmlEncode(m_Landing_Rec(m_Landing_Index).m_LandingPage)
                    .NavigateUrl = get_Link_Url(m_Landing_Rec(m_Landing_Index).m_LandingPage)
                    .Target = "_Blank"

                End With
                m_HKB_Landings_Record_TB_TR_01_TC_00.Controls.Add(m_HKB_Landing_Record_TB_TR_01_TC_00_hlink)

                'create the clicker URI link displaying the WEB LANDING PAGE with current page
                'add the HKB HyperLandingperlink to the document for display
                Dim m_HKB_Landings_Record_TB_TR_01_TC_01 As New TableCell
                With m_HKB_Landings_Record_TB_TR_01_TC_01
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "100%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                    .VerticalAlign = VerticalAlign.Middle


                    If m_Landing_Index Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                    End If

                End With
                m_HKB_Landings_Record_TB_TR_01.Controls.Add(m_HKB_Landings_Record_TB_TR_01_TC_01)


                ' Shows the record's weekday on the right of the first row; it always matches the
                ' group header, because every record in a group shares the same weekday.
                Dim m_HKB_Landing_Record_TB_TR_01_TC_01_01_lbl As New Label
                With m_HKB_Landing_Record_TB_TR_01_TC_01_01_lbl
                    .CssClass = CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Text = m_DayOfWeek_Name
                End With
                m_HKB_Landings_Record_TB_TR_01_TC_01.Controls.Add(m_HKB_Landing_Record_TB_TR_01_TC_01_01_lbl)


                'add the specific record perspective [row] ========================================================================
                'add the landing page hyperlink to the document for display
                'create the clicker URI link displaying the WEB LANDING PAGE with current page
                'add the HKB HyperLandingperlink to the document for display
                Dim m_HKB_Landingss_Record_TB_TR_02 As New TableRow
                m_HKB_Landing_Records.Controls.Add(m_HKB_Landingss_Record_TB_TR_02)

                Dim m_HKB_Landings_Record_TB_TR_02_TC_00 As New TableCell
                With m_HKB_Landings_Record_TB_TR_02_TC_00
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "25%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

                    .VerticalAlign = VerticalAlign.Top


                    If m_Landing_Index Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                    End If

                End With
                m_HKB_Landingss_Record_TB_TR_02.Controls.Add(m_HKB_Landings_Record_TB_TR_02_TC_00)

                Dim m_HKB_Landing_Record_TB_TR_02_TC_00_lbl_01 As New Label
                With m_HKB_Landing_Record_TB_TR_02_TC_00_lbl_01
                    .CssClass = CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' Takes only the date part of m_DateLanded and only the time part of
                    ' m_TimeLanded, each in the current culture's short format, joined by a bar.
                    .Text = m_Landing_Rec(m_Landing_Index).m_DateLanded.ToShortDateString & " | " & m_Landing_Rec(m_Landing_Index).m_TimeLanded.ToShortTimeString

                End With
                m_HKB_Landings_Record_TB_TR_02_TC_00.Controls.Add(m_HKB_Landing_Record_TB_TR_02_TC_00_lbl_01)


                'create the clicker URI link displaying the WEB LANDING PAGE with current page
                'add the HKB HyperLandingperlink to the document for display
                Dim m_HKB_Landings_Record_TB_TR_01_TC_02 As New TableCell
                With m_HKB_Landings_Record_TB_TR_01_TC_02
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "55%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "0px")

                    .VerticalAlign = VerticalAlign.Top


                    If m_Landing_Index Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                    End If

                End With
                m_HKB_Landingss_Record_TB_TR_02.Controls.Add(m_HKB_Landings_Record_TB_TR_01_TC_02)

                Dim m_HKB_Landing_Record_TB_TR_02_TC_02_lbl_02_viaSE As New Label
                With m_HKB_Landing_Record_TB_TR_02_TC_02_lbl_02_viaSE
                    .CssClass = CssStyle_Text
                    .Style.Add(HtmlTextWriterStyle.Color, "wheat")
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' The keyword is HTML-encoded and then wrapped in square brackets.
                    .Text = "[" & Me.Context.Server.HtmlEncode(m_Landing_Rec(m_Landing_Index).m_Keyword) & "]"
                    .ToolTip = "Query used to generate this record"

                End With
                ' The keyword cell is the wide middle column (55%) between the date and the
                ' address columns.
                m_HKB_Landings_Record_TB_TR_01_TC_02.Controls.Add(m_HKB_Landing_Record_TB_TR_02_TC_02_lbl_02_viaSE)


                Dim m_HKB_Landings_Record_TB_TR_02_TC_02_03 As New TableCell
                With m_HKB_Landings_Record_TB_TR_02_TC_02_03
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "20%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                    .VerticalAlign = VerticalAlign.Top


                    If m_Landing_Index Mod 2 = 0 Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                    Else
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                    End If

                End With
                m_HKB_Landingss_Record_TB_TR_02.Controls.Add(m_HKB_Landings_Record_TB_TR_02_TC_02_03)


                Dim m_HKB_Landings_Record_TB_TR_02_TC_02_03_hlink As New HyperLink
                With m_HKB_Landings_Record_TB_TR_02_TC_02_03_hlink
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, TextValue_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .Style.Add(HtmlTextWriterStyle.TextDecoration, "underline")
                    .ToolTip = "Use IPChecking.com to find the GeoLocation of the Click"
                    .Text = Me.Context.Server.HtmlEncode(m_Landing_Rec(m_Landing_Index).m_SourceIPAddress)
                    ' The address is URL-encoded for the query string and HTML-encoded separately
                    ' for the visible text, because the two contexts need different escaping.
                    .NavigateUrl = "http://www.ipchecking.com/?ip=" & Me.Context.Server.UrlEncode(m_Landing_Rec(m_Landing_Index).m_SourceIPAddress)
                    .Target = "_Blank"

                End With
                m_HKB_Landings_Record_TB_TR_02_TC_02_03.Controls.Add(m_HKB_Landings_Record_TB_TR_02_TC_02_03_hlink)


                'create the clicker URI link displaying the WEB LANDING PAGE with current page
                'add the HKB HyperLandingperlink to the document for display
                Dim m_HKB_Landingss_Record_TB_TR_03 As New TableRow
                m_HKB_Landing_Records.Controls.Add(m_HKB_Landingss_Record_TB_TR_03)

                Dim m_HKB_Landings_Record_TB_TR_03_TC_03_01 As New TableCell
                With m_HKB_Landings_Record_TB_TR_03_TC_03_01
                    .ColumnSpan = 2
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "80%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
                    .Style.Add(HtmlTextWriterStyle.PaddingLeft, "5px")

                    .VerticalAlign = VerticalAlign.Top

                    .Style.Add("border-bottom", "solid 1px #333333")

                    ' The filtered raw data is lower-cased before the test, so "adurl" or "aclk"
                    ' in any letter case turns this cell olive, rgb(85,107,47), instead of the
                    ' stripe colour. Or evaluates both Contains calls.
                    If m_Landing_Rec(m_Landing_Index).m_RawData.m_RawData_Filtered.ToLower.Contains("adurl") Or m_Landing_Rec(m_Landing_Index).m_RawData.m_RawData_Filtered.ToLower.Contains("aclk") Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")

                    Else
                        If m_Landing_Index Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                        End If
                    End If

                End With
                m_HKB_Landingss_Record_TB_TR_03.Controls.Add(m_HKB_Landings_Record_TB_TR_03_TC_03_01)


                Dim m_HKB_Landing_Record_TB_TR_03_TC_06_lbl As New Label
                With m_HKB_Landing_Record_TB_TR_03_TC_06_lbl
                    .CssClass = CssStyle_MiniText
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.70em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    ' The raw data is shown HTML-encoded in the smaller mini-text style.
                    .Text = Me.Context.Server.HtmlEncode(m_Landing_Rec(m_Landing_Index).m_RawData.m_RawData_Filtered)

                End With
                m_HKB_Landings_Record_TB_TR_03_TC_03_01.Controls.Add(m_HKB_Landing_Record_TB_TR_03_TC_06_lbl)


                Dim m_HKB_Landings_Record_TB_TR_03_TC_03_02 As New TableCell
                With m_HKB_Landings_Record_TB_TR_03_TC_03_02
                    .Style.Add(HtmlTextWriterStyle.Height, "22px")
                    .Style.Add(HtmlTextWriterStyle.Width, "20%")
                    .Style.Add(HtmlTextWriterStyle.TextAlign, "right")
                    .Style.Add(HtmlTextWriterStyle.PaddingRight, "3px")

                    .VerticalAlign = VerticalAlign.Top

                    .Style.Add("border-bottom", "solid 1px #333333")

                    ' Same test as the left cell, so the olive highlight always covers both cells
                    ' of the third row together.
                    If m_Landing_Rec(m_Landing_Index).m_RawData.m_RawData_Filtered.ToLower.Contains("adurl") Or m_Landing_Rec(m_Landing_Index).m_RawData.m_RawData_Filtered.ToLower.Contains("aclk") Then
                        .Style.Add(HtmlTextWriterStyle.BackgroundColor, "rgb(85,107,47)")

                    Else

                        If m_Landing_Index Mod 2 = 0 Then
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_Black)

                        Else
                            .Style.Add(HtmlTextWriterStyle.BackgroundColor, m_Color_White)
                        End If
                    End If
                End With
                m_HKB_Landingss_Record_TB_TR_03.Controls.Add(m_HKB_Landings_Record_TB_TR_03_TC_03_02)

                Dim m_HKB_Landings_Record_TB_TR_03_TC_03_02_hlink As New HyperLink
                With m_HKB_Landings_Record_TB_TR_03_TC_03_02_hlink
                    .CssClass = CssStyle_PageLinks
                    .Style.Add(HtmlTextWriterStyle.Color, Text_FontColor)
                    .Style.Add(HtmlTextWriterStyle.FontSize, "0.75em")
                    .Style.Add(HtmlTextWriterStyle.FontWeight, "normal")
                    .ToolTip = m_Landing_Rec(m_Landing_Index).m_SearchEngine
                    .Text = Me.Context.Server.HtmlEncode(m_Landing_Rec(m_Landing_Index).m_SearchEngine)
                    .NavigateUrl = "http://www." & m_Landing_Rec(m_Landing_Index).m_SearchEngine
                    .Target = "_Blank"

                End With
                m_HKB_Landings_Record_TB_TR_03_TC_03_02.Controls.Add(m_HKB_Landings_Record_TB_TR_03_TC_03_02_hlink)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the address unchanged when it is an absolute http or https URL or looks relative,
    ''' and returns an empty string otherwise. A null or empty input comes back as given. Examples:
    ''' "page.aspx" has no colon and is returned; "mailto:x" parses as absolute with another scheme
    ''' and yields an empty string.
    ''' </summary>
    Private Function get_Link_Url(ByVal m_Url As String) As String
        Dim m_Uri As Uri = Nothing
        If String.IsNullOrEmpty(m_Url) Then Return m_Url

        ' Parsing uses the trimmed string, but the untrimmed original is what gets returned.
        If Uri.TryCreate(m_Url.Trim(), UriKind.Absolute, m_Uri) Then
            If m_Uri.Scheme = Uri.UriSchemeHttp OrElse m_Uri.Scheme = Uri.UriSchemeHttps Then Return m_Url
            Return String.Empty
        End If

        ' Reached only when the string is not an absolute URI. A colon counts as a scheme
        ' separator only when no "/", "?" or "#" comes before it. For example, "x?y=a:b" has "?"
        ' at position 1 before the colon at position 5, so it is kept as relative.
        Dim m_Colon As Integer = m_Url.IndexOf(":"c)
        Dim m_Delimiter As Integer = m_Url.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        If m_Colon < 0 OrElse (m_Delimiter >= 0 AndAlso m_Delimiter < m_Colon) Then Return m_Url

        ' A colon with no delimiter before it is read as a scheme that is not http or https, so
        ' the address is dropped.
        Return String.Empty
    End Function

#Region "HKB Controls - Modal Parent Layer - lbl_HKB_SplashStatus"
    ''' <summary>
    ''' Builds a full-page layer at z-index 999 and a 480px splash panel above it at z-index 1000,
    ''' both absolutely positioned and hidden. Both are appended to this control's own Controls, and
    ''' their id attributes are the literals panel_HKB_Modal and _panel_HKB_Splash used in the
    ''' modalShowSplashPanel script text.
    ''' </summary>
    Private Sub module_HKB_SplashScreen()
        Dim m_clientScript As ClientScriptManager = Page.ClientScript

        Dim m_HKB_Modal_Panel As Panel
        Dim m_HKB_Splash_Panel As Panel

        Dim m_HKB_Control_Type As Type = Me.GetType

        'load the client JScript for the contollers 
        'assign the __doPostBack event
        If Not m_clientScript.IsClientScriptIncludeRegistered(m_HKB_Control_Type, "toolTipWindows") Then
            ' The include is keyed "toolTipWindows" and points at the embedded resource
            ' HKB_Project.toolTipWindow.js.
            m_clientScript.RegisterClientScriptInclude("toolTipWindows", m_clientScript.GetWebResourceUrl(m_HKB_Control_Type, "HKB_Project.toolTipWindow.js"))
        End If

        'reset the __doPostBack for the control
        If Not m_clientScript.IsClientScriptIncludeRegistered(m_HKB_Control_Type, "toolTipWindows") Then
            m_clientScript.RegisterStartupScript(m_HKB_Control_Type, "toolTipWindows", "modalShowSplashPanel('" & "panel_HKB_Modal" & "', '" & "_panel_HKB_Splash" & "');", True)
        End If


        'create the modal darken panel
        '=================================================================
        m_HKB_Modal_Panel = New Panel()
        With m_HKB_Modal_Panel
            ' Raw id attribute so the rendered id is the literal that the script text refers to.
            .Attributes.Add("id", "panel_HKB_Modal")
            .CssClass = "HKB_Translucent"
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "#404040")
            ' Covers the page from its top-left corner at full width and height, under the splash
            ' panel.
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "100%")
            .Style.Add(HtmlTextWriterStyle.ZIndex, "999")
            .Style.Add(HtmlTextWriterStyle.Position, "absolute")
            .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")
            .Style.Add(HtmlTextWriterStyle.Top, "0px")
            .Style.Add(HtmlTextWriterStyle.Left, "0px")

        End With
        Me.Controls.Add(m_HKB_Modal_Panel)


        'create the modal darken panel
        '=================================================================
        m_HKB_Splash_Panel = New Panel()
        With m_HKB_Splash_Panel
            .CssClass = "HKB_Non_Translucent"
            ' Raw id attribute matching the second argument of the modalShowSplashPanel call text.
            .Attributes.Add("id", "_panel_HKB_Splash")
            .Style.Add(HtmlTextWriterStyle.Width, "480px")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "center")
            .Style.Add(HtmlTextWriterStyle.Margin, "0px auto")
            .Style.Add(HtmlTextWriterStyle.ZIndex, "1000")
            .Style.Add(HtmlTextWriterStyle.Position, "absolute")
            .Style.Add(HtmlTextWriterStyle.Visibility, "hidden")
            ' Placed 140px from the top and left of its positioned ancestor rather than centred;
            ' the auto margin has no effect on absolute placement.
            .Style.Add(HtmlTextWriterStyle.Top, "140px")
            .Style.Add(HtmlTextWriterStyle.Left, "140px")

        End With
        Me.Controls.Add(m_HKB_Splash_Panel)


        'create the primary login control container
        '==========================================================================
        Dim m_Table_container_Splash As New Table
        With m_Table_container_Splash
            .CellPadding = 0
            .CellSpacing = 0
            .Style.Add(HtmlTextWriterStyle.Width, "480px")
            .Style.Add(HtmlTextWriterStyle.Height, "360px")
            .Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
            ' Background is the embedded image HKB_Project.HKB_Splash_LoginScreen.png, drawn once,
            ' without repeating, over a black 480 by 360 fill.
            .Style.Add(HtmlTextWriterStyle.BackgroundImage, m_clientScript.GetWebResourceUrl(m_HKB_Control_Type, "HKB_Project.HKB_Splash_LoginScreen.png"))
            .Style.Add("background-repeat", "no-repeat")

            ' Border colour, style and width are copied from this control, so the splash frame
            ' follows whatever border the control itself is given.
            .BorderColor = Me.BorderColor
            .BorderStyle = Me.BorderStyle
            .BorderWidth = Me.BorderWidth

        End With
        m_HKB_Splash_Panel.Controls.Add(m_Table_container_Splash)

        Dim m_Table_container_Splash_TR_1 As New TableRow
        m_Table_container_Splash.Controls.Add(m_Table_container_Splash_TR_1)

        Dim m_Table_container_Splash_TR_1_TC_1 As New TableCell
        With m_Table_container_Splash_TR_1_TC_1
            .Style.Add(HtmlTextWriterStyle.Width, "100%")
            .Style.Add(HtmlTextWriterStyle.Height, "100%")
            .Style.Add(HtmlTextWriterStyle.TextAlign, "left")
            .Style.Add(HtmlTextWriterStyle.PaddingLeft, "20px")
            ' The single cell fills the table and aligns its content to the bottom, so the status
            ' text sits along the lower edge of the image, indented 20px.
            .VerticalAlign = VerticalAlign.Bottom

        End With
        m_Table_container_Splash_TR_1.Controls.Add(m_Table_container_Splash_TR_1_TC_1)


        ' Assigned to the class field rather than a local, so the label stays reachable after this
        ' method returns; calling the method again replaces it with a new label.
        lbl_SplashStatus = New Label
        With lbl_SplashStatus
            .CssClass = CssStyle_Text
            .Style.Add(HtmlTextWriterStyle.Width, "95%")
            .Style.Add(HtmlTextWriterStyle.PaddingBottom, "10px")
            .Style.Add(HtmlTextWriterStyle.Color, "white")
            .Text = "Welcome to the HKB Project"

        End With
        m_Table_container_Splash_TR_1_TC_1.Controls.Add(lbl_SplashStatus)

    End Sub
#End Region


End Class
End Namespace
