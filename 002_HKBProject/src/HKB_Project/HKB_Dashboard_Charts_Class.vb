Namespace HKB_Project
''' <summary>
''' Draws the dashboard's graphs of today's activity (one column per hour, or per crawler) and
''' returns the URL of the PNG the dashboard shows.
''' </summary>
Public Class HKB_Dashboard_Charts_Class

    ' The size of the dashboard's graph cells.
    Private Const graph_Width As Integer = 400
    ''' <summary>
    ''' The organic graph uses each of today's LandingJournel entries, since get_Todays_Landings
    ''' already keeps only entries dated today, and reads only their Time. An unreadable file gives
    ''' an empty list, and the graph then shows 24 zero columns.
    ''' </summary>
    Private Const graph_Height As Integer = 214

    Public Function create_Todays_Website_Graph_Organic(ByVal Control_ID As String) As String
        Dim times As New List(Of Date)
        For Each landing As LandingJournelDataLandingJournel In HKB_Dashboard_Class.get_Todays_Landings()
            times.Add(landing.Time)
        Next
        Return draw_Hours_Graph(Control_ID, "Today's organic landings by hour", times, "HKB_DB_Website_Graph.png")
    End Function

    Public Function create_Todays_Website_Graph_PayPerClick(ByVal Control_ID As String) As String
        ' Keeps the PayPerClick.xml records whose DateLanded falls on today and maps each one to
        ' its TimeLanded, whose hour picks the column. An unreadable file gives an empty list and
        ' an all-zero graph.
        Dim times As List(Of Date) = HKB_Landings_Charts_Class.read_Records(Of HKB_PayPerClick, HKB_PayPerClickPayPerClick_Record)("PayPerClick.xml", Function(f) f.PayPerClick_Record).FindAll(Function(rec) rec.DateLanded.Date = Date.Today).ConvertAll(Function(rec) rec.TimeLanded)
        Return draw_Hours_Graph(Control_ID, "Today's pay per click landings by hour", times, "HKB_DB_Website_Graph_PayPerClick.png")
    End Function

    Public Function create_Todays_Website_Graph_Backlinks(ByVal Control_ID As String) As String
        ' Takes the same steps as the pay-per-click graph, but over BackLink.xml.
        Dim times As List(Of Date) = HKB_Landings_Charts_Class.read_Records(Of HKB_BackLink, HKB_BackLinkBackLink_Record)("BackLink.xml", Function(f) f.BackLink_Record).FindAll(Function(rec) rec.DateLanded.Date = Date.Today).ConvertAll(Function(rec) rec.TimeLanded)
        Return draw_Hours_Graph(Control_ID, "Today's backlink landings by hour", times, "HKB_DB_Website_Graph_Backlinks.png")
    End Function

    ''' <summary>
    ''' Today's visits of each crawler.
    ''' </summary>
    Public Function create_Todays_Crawler_Graph(ByVal Control_ID As String) As String
        ' names and counts are parallel lists: a crawler's count sits at the same index as its
        ' name, in order of the crawler's first appearance.
        Dim names As New List(Of String)
        Dim counts As New List(Of Integer)
        For Each visit As SearchBot_JournelSearchBot_Record In HKB_Dashboard_Class.get_Todays_Crawler_Visits()
            If Not names.Contains(visit.Bot_Name) Then
                names.Add(visit.Bot_Name)
                counts.Add(0)
            End If
            ' Visits by A, B and then A give names [A, B] and counts [2, 1].
            counts(names.IndexOf(visit.Bot_Name)) += 1
        Next
        Return HKB_Landings_Charts_Class.draw_Column_Graph(Control_ID, "Today's crawler visits", names, counts, "HKB_DB_Crawler_Graph.png", graph_Width, graph_Height)
    End Function

    Private Function draw_Hours_Graph(ByVal p_Control_ID As String, ByVal p_Title As String, ByVal p_Times As List(Of Date), ByVal p_ImageName As String) As String
        Dim labels As New List(Of String)
        Dim counts As New List(Of Integer)
        ' Every hour from 0 to 23 gets a column, even an hour with no landings. Times 09:15, 09:40
        ' and 14:05 give 2 in column 9, 1 in column 14 and 0 in every other column.
        For hour As Integer = 0 To 23
            labels.Add(hour.ToString)
            counts.Add(p_Times.FindAll(Function(x) x.Hour = hour).Count)
        Next
        ' Passes the 400 by 214 cell size in place of draw_Column_Graph's 640 by 440 default.
        Return HKB_Landings_Charts_Class.draw_Column_Graph(p_Control_ID, p_Title, labels, counts, p_ImageName, graph_Width, graph_Height)
    End Function

End Class
End Namespace
