' Renders a PNG bar chart of crawler visit counts read from an XML file under App_Data and returns
' the app-relative URL of the saved image. The drawing method first calls the count method to size
' an array, then the records method to fill it. Both of those methods deserialize the same file on
' their own with XmlSerializer and share the two empty unknown-node handlers. Each record becomes
' its own single-point bar series, and the sum of the raw counts goes into a title. Exceptions in
' the drawing method are caught, so the caller gets the same URL whether or not a new image was
' written.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.DataVisualization.Charting

Namespace HKB_Project
Public Class HKB_Crawler_Graph_CrawlerVisits

    ''' <summary>
    ''' A Multi Series column bar graph to visually see how much crawler activity their is in the system
    ''' </summary>
    Public Function Draw_CrawlerCount_BarGraphs_MultiSeries(ByVal Control_ID As String) As String
        ' This app-relative URL and the physical path mapped below name the same file, so every
        ' call overwrites the one image that all callers share.
        Dim Front_Image_URL As String = "~/cyneVik/HKB/images/HKB_CrawlerCount_BarGraph.png"

        ' The chart and both fonts are declared outside the Try so the Finally block can dispose
        ' them when a failure happens part-way through.
        Dim chart_Landing_BarGraph As Chart = Nothing
        Dim Font_Title As Drawing.Font = Nothing
        Dim Font_Label As Drawing.Font = Nothing

        Try

            Dim Graph_Color_Shadow_Light_XML As Color
            Dim Graph_Color_Shadow_Dark_XML As Color

            Dim dtoday As DateTime = DateTime.Today

            Dim Image_Location As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images/HKB_CrawlerCount_BarGraph.png")

            ' Pixel units keep the text size fixed against the 640 by 440 image, whatever the
            ' screen DPI.
            Font_Title = New Drawing.Font("Arial", 15, FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, 0, False)
            Font_Label = New Drawing.Font("Arial", 12, FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, 0, False)

            Dim Graph_Color_Shadow_Light As Color = ColorTranslator.FromHtml("#D3DFF0")
            Dim Graph_Color_Shadow_Dark As Color = ColorTranslator.FromHtml("#FFFFFF")

            chart_Landing_BarGraph = New Chart

            '----------------------------------------------------------------------------------
            'Add the required properties to the chart
            '----------------------------------------------------------------------------------
            With chart_Landing_BarGraph
                ' The ID is built from the caller's control ID, so "Main" gives
                ' "Main_chart_Landing_BarGraph".
                .ID = Control_ID & "_chart_Landing_BarGraph"
                .AlternateText = "HKB Landing Count Bar Graph"

                .Width = 640
                .Height = 440

                .RenderType = RenderType.ImageTag
                .ImageType = ChartImageType.Png
                .ImageLocation = Image_Location

                .IsSoftShadows = True
                .AntiAliasing = AntiAliasingStyles.All

                ' With the top-to-bottom gradient set below, the background fades from black at
                ' the top to dark grey at the bottom.
                .BackColor = ColorTranslator.FromHtml("#000000")
                .BackSecondaryColor = ColorTranslator.FromHtml("#303030")

                .BorderSkin.SkinStyle = BorderSkinStyle.None

                .BorderWidth = "0"

                .BackGradientStyle = GradientStyle.TopBottom
                .BackImageWrapMode = ChartImageWrapMode.Tile
                .BackImageTransparentColor = Color.Black

                .BorderColor = Color.White

                .Palette = ChartColorPalette.None

                .ChartAreas.Add(New ChartArea("ChartArea1"))
                .ChartAreas("ChartArea1").Name = "ChartArea1"

                .ChartAreas("ChartArea1").AlignmentOrientation = AreaAlignmentOrientations.Horizontal

                .ChartAreas("ChartArea1").Area3DStyle.Enable3D = False

                .ChartAreas("ChartArea1").AxisY.TextOrientation = TextOrientation.Rotated270

                '//------Set and format the Y axis Line
                .ChartAreas("ChartArea1").AxisY.IntervalOffset = 1

                '//------Set and format the X axis Line
                .ChartAreas("ChartArea1").AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount

                .ChartAreas("ChartArea1").AxisX.LabelStyle.IsEndLabelVisible = True

                .ChartAreas("ChartArea1").AxisX.LineColor = ColorTranslator.FromHtml("#FF9900")
                .ChartAreas("ChartArea1").AxisX.LineWidth = 2

                .ChartAreas("ChartArea1").AxisX.MajorGrid.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX.TitleForeColor = Color.White
                .ChartAreas("ChartArea1").AxisX.LabelStyle.ForeColor = Color.White

                .ChartAreas("ChartArea1").AxisY.LabelStyle.IsEndLabelVisible = True
                .ChartAreas("ChartArea1").AxisY.LineColor = ColorTranslator.FromHtml("#FF9900")
                .ChartAreas("ChartArea1").AxisY.LineWidth = 2

                .ChartAreas("ChartArea1").AxisY.MajorGrid.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY.TitleForeColor = Color.White
                .ChartAreas("ChartArea1").AxisY.LabelStyle.ForeColor = Color.White

                .ChartAreas("ChartArea1").AxisX2.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX2.LabelStyle.ForeColor = ColorTranslator.FromHtml("#FFFFFF")
                .ChartAreas("ChartArea1").AxisY2.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY2.LabelStyle.ForeColor = ColorTranslator.FromHtml("#FFFFFF")

                .ChartAreas("ChartArea1").Position.Auto = True

                .ChartAreas("ChartArea1").BackColor = Color.Transparent

                '----------------------------------------------------------------------------------
                'Add the bar graph information for the graph.  Add one at a time and run the loop
                'to add more points
                '----------------------------------------------------------------------------------

                Dim Count_Records As Integer

                ' The count has to be read before the array can be declared. It is 0 when the file
                ' can't be read or parsed.
                Count_Records = Get_Page_CrawlerVisit_Count()

                ' A VB array bound is the upper index, so 3 records give indices 0 to 3, and the
                ' loop below uses only 0 to 2. With a count of 0 the array has one element, the
                ' loop never runs, and the chart has only its title.
                Dim cGtv(Count_Records) As structure_Crawlers_Graph_TotalVisits

                Dim ReturnStatus As Integer

                ' If the fill fails part-way, the entries it didn't reach keep their default
                ' values, so their bars have no name and a count of 0.
                ReturnStatus = Get_Page_CrawlerVisit_Records(cGtv)

                Dim Points As Integer

                Points = 0

                Dim loopx As Integer

                ' Each record gets its own series holding one point, so every crawler is drawn as
                ' a separate bar with its own label.
                For loopx = 0 To Count_Records - 1 Step 1

                    'Create a new series for a data point
                    Points = Points + cGtv(loopx).SearchEngine_Count

                    'load the crawler count if necessary
                    If cGtv(loopx).SearchEngine_Count = 0 Then
                        ' The total is added up before a zero is raised to 1. For counts 0, 5 and
                        ' 12 the title says 17, while the bars are 1, 5 and 12, so a crawler with
                        ' no visits still shows a visible bar.
                        cGtv(loopx).SearchEngine_Count = 1
                    End If

                    ' Series names must be unique in the collection, and the index suffix ensures
                    ' that. Every line after this one finds the series by that name.
                    .Series.Add(New Series("Series_" & loopx, 25))
                    .Series("Series_" & loopx).Name = "Series_" & loopx.ToString
                    .Series("Series_" & loopx).ChartType = SeriesChartType.Bar
                    .Series("Series_" & loopx).ShadowColor = Color.Transparent
                    .Series("Series_" & loopx).ShadowOffset = 6
                    .Series("Series_" & loopx).ChartArea = "ChartArea1"

                    'Set the data types
                    .Series("Series_" & loopx).XValueType = ChartValueType.String
                    .Series("Series_" & loopx).YValueType = ChartValueType.Int32

                    .Series("Series_" & loopx).BackGradientStyle = GradientStyle.None

                    .Series("Series_" & loopx).Font = Font_Label

                    ' Each series holds exactly this one point, so Points(0) below always refers
                    ' to it.
                    .Series("Series_" & loopx).Points.AddXY(cGtv(loopx).SearchEngine_Name, cGtv(loopx).SearchEngine_Count)
                    .Series("Series_" & loopx).Points(0).Name = cGtv(loopx).SearchEngine_Name
                    .Series("Series_" & loopx).Points(0).Label = cGtv(loopx).SearchEngine_Name
                    .Series("Series_" & loopx).Points(0).LabelForeColor = Color.White

                    ' A blank axis label keeps the crawler name off the axis, so the name appears
                    ' only as the label drawn on the bar.
                    .Series("Series_" & loopx).Points(0).AxisLabel = " "
                    .Series("Series_" & loopx).Points(0).Url = "http://www.google.com"

                    .Series("Series_" & loopx).Points(0).BorderColor = ColorTranslator.FromHtml("#000000")
                    .Series("Series_" & loopx).Points(0).BorderWidth = 2

                    .Series("Series_" & loopx).IsValueShownAsLabel = True

                    .Series("Series_" & loopx).Sort(PointSortOrder.Descending, "AxisLabel")


                    .Series("Series_" & loopx)("DrawingStyle") = "Default"
                    .Series("Series_" & loopx)("PointWidth") = "1.8"
                    ' Indexed X values place points by their position rather than by their string
                    ' X value.
                    .Series("Series_" & loopx).IsXValueIndexed = True

                Next

                '----------------------------------------------------------------------------------
                'Add a total crawler visit count to the bar graph
                '----------------------------------------------------------------------------------

                Dim CrawlerChartTitle As New Title
                With CrawlerChartTitle
                    .Name = "Titles1"
                    .Alignment = ContentAlignment.BottomLeft

                    ' The "#,###" pattern groups thousands, so a total of 1234567 becomes
                    ' "1,234,567 total registered crawler visits".
                    .Text = String.Format("{0:#,###}", Points) & " total registered crawler visits"
                    .Font = Font_Title
                    .ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")

                End With
                .Titles.Add(CrawlerChartTitle)


            End With

            chart_Landing_BarGraph.Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")

            '----------------------------------------------------------------------------------
            'Save the graphic to the correct file location
            '----------------------------------------------------------------------------------

            chart_Landing_BarGraph.SaveImage(Image_Location, ChartImageFormat.Png)

            '----------------------------------------------------------------------------------
            'Dispose the variable from memory when no longer in use
            '----------------------------------------------------------------------------------

            chart_Landing_BarGraph.Dispose()
            ' Clearing the reference after disposal stops the Finally block from disposing the
            ' chart a second time. If an exception comes earlier, the Finally block disposes it
            ' instead.
            chart_Landing_BarGraph = Nothing

        Catch ex As Exception

        Finally
            ' This runs on both success and failure. The fonts are released only after the chart
            ' that uses them has been saved or abandoned.
            If chart_Landing_BarGraph IsNot Nothing Then chart_Landing_BarGraph.Dispose()
            If Font_Title IsNot Nothing Then Font_Title.Dispose()
            If Font_Label IsNot Nothing Then Font_Label.Dispose()
        End Try

        ' The URL is returned even when building or saving the image failed, so the page may show
        ' an older image.
        Return Front_Image_URL

    End Function

    ''' <summary>
    ''' Yields the total number of records that contain crawler activities
    ''' </summary>
    Private Function Get_Page_CrawlerVisit_Count() As Integer
        '-------------------------------------------------------------------------------------------------- 
        ' This routine loads the CrawlerCount.xml file and returns the number of crawler records in it,
        ' to be used to create the bar graph.
        '-------------------------------------------------------------------------------------------------- 

        Dim xml_FullPath As String

        Dim SW_Reader As StreamReader = Nothing

        Dim Count_SearchCrawler As Integer = 0

        ' This is the same file that the records method reads, so the count and the records agree
        ' only if the file doesn't change between the two calls.
        xml_FullPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")

        Try

            '//load the saved file
            Dim Serializer As XmlSerializer = New XmlSerializer(GetType(SearchCrawlerData))
            ' Both handlers are empty, so unknown elements and attributes are passed over and
            ' deserialization carries on.
            AddHandler Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            SW_Reader = New StreamReader(xml_FullPath)

            Dim FullConfig As SearchCrawlerData = Nothing
            FullConfig = New SearchCrawlerData

            ' A missing file or malformed XML throws here, and the Catch then leaves the count at
            ' 0.
            FullConfig = DirectCast(Serializer.Deserialize(SW_Reader), SearchCrawlerData)

            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If

            Dim searchCrawler_array() As SearchCrawlerDataSearchCrawler

            searchCrawler_array = FullConfig.SearchCrawler

            ' If the file has no SearchCrawler elements, the array is Nothing and GetLength
            ' throws, so the count stays 0.
            Count_SearchCrawler = searchCrawler_array.GetLength(0)

            '//close the file once the queries have been made
            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader.Dispose()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader = Nothing
            End If
            FullConfig = Nothing

        Catch ex As Exception

            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader.Dispose()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader = Nothing
            End If

        End Try

        ' A result of 0 can mean either an empty file or a failed read, and the caller can't tell
        ' the two apart.
        Return Count_SearchCrawler

    End Function

    ''' <summary>
    ''' Gets the crawler count and names from the configuration file
    ''' </summary>
    Private Function Get_Page_CrawlerVisit_Records(ByRef cGtv() As structure_Crawlers_Graph_TotalVisits) As Integer
        '-------------------------------------------------------------------------------------------------- 
        ' This routine loads the CrawlerCount.xml file and fills the structure of records with the
        ' crawler names and counts, to be used to create the bar graph.
        '-------------------------------------------------------------------------------------------------- 

        Dim ReturnStatus As Integer = 2
        ' The status starts at 2, becomes 0 only after every record is copied, and becomes 1 on
        ' any exception.
        Dim xml_FullPath As String

        Dim SW_Reader As StreamReader = Nothing

        xml_FullPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")

        Dim searchCrawler_array() As SearchCrawlerDataSearchCrawler
        Dim Count_SearchCrawler

        Try

            '//load the saved file
            Dim Serializer As XmlSerializer = New XmlSerializer(GetType(SearchCrawlerData))
            AddHandler Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            SW_Reader = New StreamReader(xml_FullPath)

            Dim FullConfig As SearchCrawlerData = Nothing
            FullConfig = New SearchCrawlerData

            FullConfig = DirectCast(Serializer.Deserialize(SW_Reader), SearchCrawlerData)

            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If

            searchCrawler_array = FullConfig.SearchCrawler
            Count_SearchCrawler = searchCrawler_array.GetLength(0)

            ' The caller must have sized cGtv to hold at least as many entries as the file has. If
            ' the file grew since it was counted, the index overflows, the Catch sets status 1,
            ' and the entries already written stay filled.
            For loopx As Integer = 0 To Count_SearchCrawler - 1 Step 1
                cGtv(loopx) = New structure_Crawlers_Graph_TotalVisits()
                cGtv(loopx).SearchEngine_Name = searchCrawler_array(loopx).Name
                ' CInt rounds non-integers to the nearest even integer, and text that isn't
                ' numeric throws, which gives status 1.
                cGtv(loopx).SearchEngine_Count = CInt(searchCrawler_array(loopx).Count)
            Next

            '//close the file once the queries have been made
            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader.Dispose()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader = Nothing
            End If

            ReturnStatus = 0 ' = good load


        Catch ex As Exception

            If SW_Reader IsNot Nothing Then
                SW_Reader.Close()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader.Dispose()
            End If
            If SW_Reader IsNot Nothing Then
                SW_Reader = Nothing
            End If

            ReturnStatus = 1 ' = error loading or parsing file

        End Try

        Return ReturnStatus

    End Function

    ''' <summary>
    ''' An empty handler, so unknown elements neither stop deserialization nor get logged.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub 'serializer_UnknownNode

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        ' The attribute is read into a local but never used, so unknown attributes are passed
        ' over.
        Dim attr As XmlAttribute = e.Attr
    End Sub 'serializer_UnknownAttribute

End Class
End Namespace
