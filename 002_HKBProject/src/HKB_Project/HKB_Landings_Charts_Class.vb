Imports System.IO
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Web.UI.DataVisualization.Charting

Namespace HKB_Project
''' <summary>
''' Draws the landing report's graphs from the XML files in ~/App_Data/HKB and saves each as a PNG
''' in ~/cyneVik/HKB/images, returning the URL that the report's image shows. A file that cannot be
''' read gives an empty graph.
''' </summary>
Public Class HKB_Landings_Charts_Class

    ''' <summary>
    ''' Landings per page, summed over LandingRecord.xml.
    ''' </summary>
    Public Function draw_LandingPage_BarGraphs_MultiSeries(ByVal Control_ID As String) As String
        Dim pages As New Dictionary(Of String, Integer)
        For Each rec As LandingRecordDataLandingRecord In read_Records(Of LandingRecordData, LandingRecordDataLandingRecord)("LandingRecord.xml", Function(f) f.LandingRecord)
            If Not pages.ContainsKey(rec.LandingPage) Then pages(rec.LandingPage) = 0
            pages(rec.LandingPage) += rec.Count
        Next
        Return draw_Column_Graph(Control_ID, "Landings by page", New List(Of String)(pages.Keys), New List(Of Integer)(pages.Values), "HKB_LandingCount_BarGraph.png")
    End Function

    ''' <summary>
    ''' Landings by hour of the day, drawn by HKB_Landings_Class from LandingJournel.xml.
    ''' </summary>
    Public Function draw_LandingPage_TimeLanded_MultiSeries(ByVal Control_ID As String) As String
        Dim landings As New cyneVik.HKB_Landings_Class
        landings.draw_LandingTime_Graph()
        Return "~/cyneVik/HKB/images/HKB_LandingCount_TimeGraph.png"
    End Function

    ''' <summary>
    ''' Search engine landings per day over the last 21 days, from LandingJournel.xml.
    ''' </summary>
    Public Function draw_Organic_Keyword_Landing_Count_21Days(ByVal Control_ID As String) As String
        Dim dates As List(Of Date) = read_Records(Of LandingJournelData, LandingJournelDataLandingJournel)("LandingJournel.xml", Function(f) f.LandingJournel).ConvertAll(Function(rec) rec.Date)
        Return draw_Days_Graph(Control_ID, "Organic landings, last 21 days", dates, "HKB_LandingCount_30DayGraph.png")
    End Function

    ''' <summary>
    ''' Pay-per-click landings per day over the last 21 days, from PayPerClick.xml.
    ''' </summary>
    Public Function draw_PayPerClick_Marketing_Count_21Days(ByVal Control_ID As String) As String
        Dim dates As List(Of Date) = read_Records(Of HKB_PayPerClick, HKB_PayPerClickPayPerClick_Record)("PayPerClick.xml", Function(f) f.PayPerClick_Record).ConvertAll(Function(rec) rec.DateLanded)
        Return draw_Days_Graph(Control_ID, "Pay per click landings, last 21 days", dates, "HKB_PayPerClicks_TimeGraph.png")
    End Function

    ''' <summary>
    ''' Backlink landings per day over the last 21 days, from BackLink.xml.
    ''' </summary>
    Public Function draw_Backlinks_Website_Count_21Days(ByVal Control_ID As String) As String
        Dim dates As List(Of Date) = read_Records(Of HKB_BackLink, HKB_BackLinkBackLink_Record)("BackLink.xml", Function(f) f.BackLink_Record).ConvertAll(Function(rec) rec.DateLanded)
        Return draw_Days_Graph(Control_ID, "Backlink landings, last 21 days", dates, "HKB_BackLinks_TimeGraph.png")
    End Function

    ''' <summary>
    ''' The records of one of the data files of ~/App_Data/HKB; none when the file is missing or
    ''' cannot be read.
    ''' </summary>
    Friend Shared Function read_Records(Of TFile, TRecord)(ByVal p_FileName As String, ByVal p_Records As Func(Of TFile, TRecord())) As List(Of TRecord)
        Dim records As New List(Of TRecord)
        Try
            Using reader As New StreamReader(HttpContext.Current.Server.MapPath("~/App_Data/HKB/" & p_FileName))
                records.AddRange(p_Records(CType(New XmlSerializer(GetType(TFile)).Deserialize(reader), TFile)))
            End Using
        Catch ex As Exception
        End Try
        Return records
    End Function

    ''' <summary>
    ''' One column per day, from 20 days ago to today, counting the dates that fall on it.
    ''' </summary>
    Private Function draw_Days_Graph(ByVal p_Control_ID As String, ByVal p_Title As String, ByVal p_Dates As List(Of Date), ByVal p_ImageName As String) As String
        Dim labels As New List(Of String)
        Dim values As New List(Of Integer)
        For day As Integer = -20 To 0
            Dim d As Date = Date.Today.AddDays(day)
            labels.Add(d.ToString("MM-dd"))
            values.Add(p_Dates.FindAll(Function(x) x.Date = d).Count)
        Next
        Return draw_Column_Graph(p_Control_ID, p_Title, labels, values, p_ImageName)
    End Function

    ''' <summary>
    ''' Draws one column per label in the style of the other HKB graphs and saves the PNG.
    ''' </summary>
    Friend Shared Function draw_Column_Graph(ByVal p_Control_ID As String, ByVal p_Title As String, ByVal p_Labels As List(Of String), ByVal p_Values As List(Of Integer), ByVal p_ImageName As String, Optional ByVal p_Width As Integer = 640, Optional ByVal p_Height As Integer = 440) As String
        Dim imageUrl As String = "~/cyneVik/HKB/images/" & p_ImageName
        Dim graph As New Chart
        With graph
            .ID = p_Control_ID & "_chart_" & Path.GetFileNameWithoutExtension(p_ImageName)
            .Width = p_Width
            .Height = p_Height
            .BackColor = ColorTranslator.FromHtml("#000000")
            .ChartAreas.Add(New ChartArea("ChartArea1"))
            .ChartAreas("ChartArea1").AxisX.LineColor = ColorTranslator.FromHtml("#FF9900")
            .Series.Add(New Series("Series_0"))
            .Series("Series_0").ChartType = SeriesChartType.Column
            .Series("Series_0").IsValueShownAsLabel = True
            For i As Integer = 0 To p_Labels.Count - 1
                .Series("Series_0").Points.AddXY(p_Labels(i), p_Values(i))
                .Series("Series_0").Points(i).LabelForeColor = Color.White
            Next
            Dim title As New Title
            title.Text = p_Title
            title.ForeColor = Color.White
            .Titles.Add(title)
        End With
        graph.SaveImage(HttpContext.Current.Server.MapPath(imageUrl), ChartImageFormat.Png)
        graph.Dispose()
        Return imageUrl
    End Function

End Class
End Namespace
