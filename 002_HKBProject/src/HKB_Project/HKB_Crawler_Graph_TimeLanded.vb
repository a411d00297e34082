' Builds a column chart of crawler visits per hour of day, saves it as a PNG in the site's images
' folder and returns that image's app-relative path for a page to show.
' Draw_Crawler_TimeLanded_MultiSeries calls Get_Page_SearchBotJournal_Count to deserialise the
' journal XML in App_Data. It then counts each record's Visit_Time into 24 hourly counters and
' turns each counter into its own single-point column series. The image is written through a
' temporary file under a lock shared by all instances, because every call writes the same file.
' The path returned is the same whether or not drawing worked, so a call that fails before saving
' leaves any earlier image in place.
Imports Microsoft.VisualBasic
Imports System.Web.UI.DataVisualization.Charting
Imports System.Drawing
Imports System.IO
Imports System
Imports System.CodeDom.Compiler
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.UI

Namespace HKB_Project
Public Class HKB_Crawler_Graph_TimeLanded
    ''' <summary>
    ''' Shared by every instance and request, so only one call at a time can check for, replace or
    ''' move the PNG. Every call targets the same fixed path.
    ''' </summary>
    Private Shared ReadOnly SaveLock As New Object()

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Control_ID is used only as a prefix for the chart's ID. The function always returns the
    ''' app-relative image path, even after an exception was caught and dropped below, so the return
    ''' value does not tell a caller whether a new image was drawn.
    ''' </summary>
    Public Function Draw_Crawler_TimeLanded_MultiSeries(ByVal Control_ID As String) As String

        ' The physical path used for saving and the app-relative path returned to the page name
        ' the same file, so change them together.
        Dim chartfilepath As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images/HKB_CrawlerCount_TimeGraph.png")
        Dim chartfilePath_Web = "~/cyneVik/HKB/images/HKB_CrawlerCount_TimeGraph.png"

        ' The fonts are created outside the Try so that the Finally block can dispose of them on
        ' every path, including after an exception.
        Dim titleFont As New Font("Arial", 15, Drawing.FontStyle.Bold, GraphicsUnit.Pixel)
        Dim textFont As New Font("Arial", 8, Drawing.FontStyle.Regular, GraphicsUnit.Pixel)

        Try
            Dim m_Count As Integer = 0
            Dim todaysdate As Date = Date.Today

            Dim BGColor_ADMIN_ADMINMenu As Color = System.Drawing.ColorTranslator.FromHtml("#D3DFF0")
            Dim BGColor_ADMIN_ADMINTopic As Color = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")

            Dim chart_CrawlerVisitsCount As New Chart()
            '==================================================================================================


            With chart_CrawlerVisitsCount
                .ID = Control_ID & "_chart_TimeLanded_BarGraph"
                .AlternateText = "HKB Time Landed Bar Graph"

                .Width = 640
                .Height = 440
                .RenderType = System.Web.UI.DataVisualization.Charting.RenderType.ImageTag
                .ImageType = ChartImageType.Png
                .ImageLocation = chartfilepath
                .IsSoftShadows = True
                .AntiAliasing = AntiAliasingStyles.All
                ' The background is a top-to-bottom gradient from black to #303030, and the chart
                ' area itself is made transparent further down so the gradient shows through.
                .BackColor = System.Drawing.ColorTranslator.FromHtml("#000000")
                .BackSecondaryColor = System.Drawing.ColorTranslator.FromHtml("#303030")
                .BorderSkin.SkinStyle = BorderSkinStyle.None
                .BorderWidth = CInt("0")
                .BackGradientStyle = GradientStyle.TopBottom
                .BackImageWrapMode = ChartImageWrapMode.Tile
                .BackImageTransparentColor = Color.Black
                .BorderColor = Drawing.Color.White
                .Palette = ChartColorPalette.None

                .ChartAreas.Add(New ChartArea("ChartArea1"))
                .ChartAreas("ChartArea1").Name = "ChartArea1"
                .ChartAreas("ChartArea1").AlignmentOrientation = AreaAlignmentOrientations.Vertical
                .ChartAreas("ChartArea1").Area3DStyle.Enable3D = False
                .ChartAreas("ChartArea1").AxisY.TextOrientation = TextOrientation.Rotated270
                .ChartAreas("ChartArea1").AxisY.IntervalOffset = 1

                .ChartAreas("ChartArea1").AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount

                .ChartAreas("ChartArea1").AxisX.LabelStyle.IsEndLabelVisible = True
                .ChartAreas("ChartArea1").AxisX.LineColor = System.Drawing.ColorTranslator.FromHtml("#0099FF")
                .ChartAreas("ChartArea1").AxisX.LineWidth = 2
                .ChartAreas("ChartArea1").AxisX.MajorGrid.LineColor = System.Drawing.ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX.TitleForeColor = System.Drawing.Color.White
                .ChartAreas("ChartArea1").AxisX.LabelStyle.ForeColor = System.Drawing.Color.White
                ' A single custom label spanning X positions 0 to 250 puts this caption text on
                ' the X axis.
                .ChartAreas("ChartArea1").AxisX.CustomLabels.Add(0, 250, "Crawler Visits by Time of Day")


                .ChartAreas("ChartArea1").AxisY.LabelStyle.IsEndLabelVisible = True
                .ChartAreas("ChartArea1").AxisY.LineColor = System.Drawing.ColorTranslator.FromHtml("#0099FF")
                .ChartAreas("ChartArea1").AxisY.LineWidth = 2
                .ChartAreas("ChartArea1").AxisY.MajorGrid.LineColor = System.Drawing.ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY.TitleForeColor = System.Drawing.Color.White
                .ChartAreas("ChartArea1").AxisY.LabelStyle.ForeColor = System.Drawing.Color.White
                .ChartAreas("ChartArea1").AxisX2.LineColor = System.Drawing.ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX2.LabelStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")
                .ChartAreas("ChartArea1").AxisY2.LineColor = System.Drawing.ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY2.LabelStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")
                .ChartAreas("ChartArea1").Position.Auto = True
                .ChartAreas("ChartArea1").BackColor = Color.Transparent
                '====================================================================================================

                Dim myHour As Integer = 0
                ' Maps an hour index to its label text. Slots 0 to 23 are filled below, and the
                ' series loop reads only indexes 0 to 23 because it is bounded by the 24 counters.
                ' Slot 24 stays Nothing.
                Dim monthArray(24) As String
                Dim MonthArray_Index As Integer = 0
                Dim SeriesIndex As Integer = 0

                Dim arrSum_TimeOfDay() As Integer
                ' ReDim with upper bound 23 gives 24 counters, one for each hour of the day. The
                ' explicit zeros that follow match the Integer default.
                ReDim arrSum_TimeOfDay(23)
                arrSum_TimeOfDay(0) = 0
                arrSum_TimeOfDay(1) = 0
                arrSum_TimeOfDay(2) = 0
                arrSum_TimeOfDay(3) = 0
                arrSum_TimeOfDay(4) = 0
                arrSum_TimeOfDay(5) = 0
                arrSum_TimeOfDay(6) = 0
                arrSum_TimeOfDay(7) = 0
                arrSum_TimeOfDay(8) = 0
                arrSum_TimeOfDay(9) = 0
                arrSum_TimeOfDay(10) = 0
                arrSum_TimeOfDay(11) = 0
                arrSum_TimeOfDay(12) = 0
                arrSum_TimeOfDay(13) = 0
                arrSum_TimeOfDay(14) = 0
                arrSum_TimeOfDay(15) = 0
                arrSum_TimeOfDay(16) = 0
                arrSum_TimeOfDay(17) = 0
                arrSum_TimeOfDay(18) = 0
                arrSum_TimeOfDay(19) = 0
                arrSum_TimeOfDay(20) = 0
                arrSum_TimeOfDay(21) = 0
                arrSum_TimeOfDay(22) = 0
                arrSum_TimeOfDay(23) = 0

                monthArray(0) = "0"
                monthArray(1) = "1"
                monthArray(2) = "2"
                monthArray(3) = "3"
                monthArray(4) = "4"
                monthArray(5) = "5"
                monthArray(6) = "6"
                monthArray(7) = "7"
                monthArray(8) = "8"
                monthArray(9) = "9"
                monthArray(10) = "10"
                monthArray(11) = "11"
                monthArray(12) = "12"
                monthArray(13) = "13"
                monthArray(14) = "14"
                monthArray(15) = "15"
                monthArray(16) = "16"
                monthArray(17) = "17"
                monthArray(18) = "18"
                monthArray(19) = "19"
                monthArray(20) = "20"
                monthArray(21) = "21"
                monthArray(22) = "22"
                monthArray(23) = "23"


                Dim i As Integer = 0

                ' If the journal cannot be read, Nothing comes back and .Length throws. That
                ' exception is caught below, so no image is written and the fixed path is still
                ' returned.
                Dim SearchBot_Records() As SearchBot_JournelSearchBot_Record = Get_Page_SearchBotJournal_Count()
                m_Count = SearchBot_Records.Length

                Dim mLandingPage As String = Nothing
                Dim mVisitTime As Date
                Dim j As Integer = 0
                Dim MonthCount As Integer = 0


                ' Example: a Visit_Time of 14:37 has Hour 14, which adds one to
                ' arrSum_TimeOfDay(14). Date.Hour is always between 0 and 23, so each record lands
                ' in exactly one bucket.
                For i = 0 To m_Count - 1
                    mVisitTime = SearchBot_Records(i).Visit_Time
                    myHour = Convert.ToInt32(mVisitTime.Hour)
                    Select Case myHour
                        Case 0 : arrSum_TimeOfDay(0) += 1
                        Case 1 : arrSum_TimeOfDay(1) += 1
                        Case 2 : arrSum_TimeOfDay(2) += 1
                        Case 3 : arrSum_TimeOfDay(3) += 1
                        Case 4 : arrSum_TimeOfDay(4) += 1
                        Case 5 : arrSum_TimeOfDay(5) += 1
                        Case 6 : arrSum_TimeOfDay(6) += 1
                        Case 7 : arrSum_TimeOfDay(7) += 1
                        Case 8 : arrSum_TimeOfDay(8) += 1
                        Case 9 : arrSum_TimeOfDay(9) += 1
                        Case 10 : arrSum_TimeOfDay(10) += 1
                        Case 11 : arrSum_TimeOfDay(11) += 1
                        Case 12 : arrSum_TimeOfDay(12) += 1
                        Case 13 : arrSum_TimeOfDay(13) += 1
                        Case 14 : arrSum_TimeOfDay(14) += 1
                        Case 15 : arrSum_TimeOfDay(15) += 1
                        Case 16 : arrSum_TimeOfDay(16) += 1
                        Case 17 : arrSum_TimeOfDay(17) += 1
                        Case 18 : arrSum_TimeOfDay(18) += 1
                        Case 19 : arrSum_TimeOfDay(19) += 1
                        Case 20 : arrSum_TimeOfDay(20) += 1
                        Case 21 : arrSum_TimeOfDay(21) += 1
                        Case 22 : arrSum_TimeOfDay(22) += 1
                        Case 23 : arrSum_TimeOfDay(23) += 1
                    End Select
                Next

                Dim k As Integer = 0
                ' Each hour becomes a separate series holding one point, so the chart ends up with
                ' 24 column series named Series_0 to Series_23, all in ChartArea1.
                For k = 0 To arrSum_TimeOfDay.Length - 1
                    If arrSum_TimeOfDay(k) = 0 Then arrSum_TimeOfDay(k) = 0
                    .Series.Add(New Series("Series_" & k))
                    .Series("Series_" & k).Name = "Series_" & monthArray(k).ToString
                    .Series("Series_" & k).ChartType = SeriesChartType.Column
                    .Series("Series_" & k).ShadowColor = Color.Transparent
                    .Series("Series_" & k).ShadowOffset = 6
                    .Series("Series_" & k).ChartArea = "ChartArea1"
                    .Series("Series_" & k).XValueType = ChartValueType.Int32
                    .Series("Series_" & k).YValueType = ChartValueType.Int32
                    .Series("Series_" & k).BackGradientStyle = GradientStyle.None
                    .Series("Series_" & k).Font = textFont
                    ' The point's X value is the hour text and its Y value is that hour's count.
                    ' Its label reads like 14:00, and its axis label is set to a single space.
                    .Series("Series_" & k).Points.AddXY(monthArray(k), arrSum_TimeOfDay(k))
                    .Series("Series_" & k).Points(0).Name = k.ToString
                    .Series("Series_" & k).Points(0).Label = monthArray(k) & ":00"
                    .Series("Series_" & k).Points(0).LabelForeColor = Color.White
                    .Series("Series_" & k).Points(0).AxisLabel = " "
                    .Series("Series_" & k).Points(0).BorderColor = System.Drawing.ColorTranslator.FromHtml("#000000")
                    .Series("Series_" & k).Points(0).BorderWidth = 2
                    .Series("Series_" & k).IsValueShownAsLabel = False
                    .Series("Series_" & k).Sort(PointSortOrder.Descending, "AxisLabel")
                    .Series("Series_" & k)("DrawingStyle") = "Default"
                    ' These are custom attributes set by name as strings. PointWidth sets the
                    ' column width relative to the X interval.
                    .Series("Series_" & k)("PointWidth") = "2.0"
                Next

                ' The title is drawn in white at the bottom left with the 15-pixel bold font.
                Dim chartTitle As New Title()
                With chartTitle
                    .Name = "Titles1"
                    .Alignment = Drawing.ContentAlignment.BottomLeft
                    .Text = "Search Engine Visits by Time of Day"
                    .Font = titleFont
                    .ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")
                End With
                .Titles.Add(chartTitle)

            End With
            chart_CrawlerVisitsCount.Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")
            ' Writes the PNG to a temporary file and then swaps it in for the previous one. The
            ' application needs write access to that images folder.
            SyncLock SaveLock
                ' The GUID makes the temporary name unique for each call. The file sits next to
                ' the target with .tmp added, so the swap stays inside one folder.
                Dim tempfilepath As String = chartfilepath & "." & Guid.NewGuid().ToString("N") & ".tmp"
                chart_CrawlerVisitsCount.SaveImage(tempfilepath, ChartImageFormat.Png)
                ' File.Replace needs the destination to exist and File.Move needs it to be absent,
                ' so this check picks between them. The lock stops a concurrent call from creating
                ' the file between the check and the move. Passing Nothing to Replace keeps no
                ' backup copy.
                If File.Exists(chartfilepath) Then
                    File.Replace(tempfilepath, chartfilepath, Nothing)
                Else
                    File.Move(tempfilepath, chartfilepath)
                End If
            End SyncLock
            ' The chart is disposed only after SaveImage has finished, because saving needs the
            ' fully built chart.
            chart_CrawlerVisitsCount.Dispose()
            chart_CrawlerVisitsCount = Nothing

        Catch ex As Exception
        Finally
            ' The fonts are disposed after the chart, since the series held textFont until the
            ' image was saved.
            titleFont.Dispose()
            textFont.Dispose()
        End Try

        Return chartfilePath_Web
    End Function


    ''' <summary>
    ''' Deserialises the journal XML into a SearchBot_Journel and returns its record array. If
    ''' anything throws, the reader is closed and Nothing is returned, which the caller has to allow
    ''' for.
    ''' </summary>
    Private Function Get_Page_SearchBotJournal_Count() As SearchBot_JournelSearchBot_Record()
        Dim treader As StreamReader = Nothing
        Dim SearchBot_Records() As SearchBot_JournelSearchBot_Record = Nothing

        Try
            Dim xmlFile As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
            Dim serializer As XmlSerializer = Nothing

            serializer = New XmlSerializer(GetType(SearchBot_Journel))
            ' Attaching these handlers routes unknown elements and attributes in the XML to the
            ' handlers at the end of this class instead of to default handling.
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            treader = New StreamReader(xmlFile)

            Dim Crawler_Journel_Combined As New SearchBot_Journel()
            Crawler_Journel_Combined = CType(serializer.Deserialize(treader), SearchBot_Journel)
            ' The reader is closed straight after deserialising, so the file handle is released
            ' before the records are used.
            If treader IsNot Nothing Then treader.Close()

            SearchBot_Records = Crawler_Journel_Combined.SearchBot_Record
            Dim m_Count As Integer = SearchBot_Records.Length

            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing

        Catch ex As Exception
            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing
        End Try

        Return SearchBot_Records
    End Function

    ''' <summary>
    ''' Takes no action, so deserialisation carries on past any unknown element.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
    End Sub
    ''' <summary>
    ''' Copies the unknown attribute into a local and does nothing further, so deserialisation
    ''' carries on past it.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

End Class

End Namespace
