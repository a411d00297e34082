' Builds a bar chart of how many journal records fall in each hour of the day, writes it as a PNG
' under the site, and returns the image's app-relative path. Get_Rampart_Attack_TimeGraph
' deserializes the journal XML into record objects. Draw_Rampart_AttackTime_MultiSeries counts
' each record's Time.Hour into 24 counters, adds one single-point column series per hour, and
' saves the rendered chart. A shared lock object serializes the file write, because every call
' targets the same image file. Exceptions raised while drawing are absorbed, so the path comes
' back even when no new image was written.
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Drawing2D
Imports System.Drawing


Imports System.Web.UI.DataVisualization
Imports System.Web.UI.DataVisualization.Charting

Namespace HKB_Project
Public Class HKB_Rampart_Graph_AttackTimes

    ''' <summary>
    ''' Shared, so one lock object covers every instance of the class in the application. It keeps
    ''' concurrent requests from writing the single fixed PNG at the same moment.
    ''' </summary>
    Private Shared ReadOnly chartFileLock As New Object()

#Region "Draw Bar Graph"

    ''' <summary>
    ''' Control_ID only feeds the chart's ID. The result is always the constant app-relative "~/"
    ''' path in RampartFilePath, not the physical path that SaveImage writes to.
    ''' </summary>
    Public Function Draw_Rampart_AttackTime_MultiSeries(ByVal Control_ID As String) As String
        ' Must name the same location as the MapPath argument below: this form is returned to the
        ' caller, and the mapped form is where the image is written.
        Dim RampartFilePath As String = "~/cyneVik/HKB/images/HKB_Rampart_AttackTime.png"
        ' Declared before the Try so the Finally block can dispose whatever was created before a
        ' failure.
        Dim mychart As Chart = Nothing
        Dim titleFont As Font = Nothing
        Dim textFont As Font = Nothing
        Try
            Dim dt As DateTime = DateTime.Now
            Dim myDateString As String = dt.ToString("MM-dd-yyyy")


            Dim strFilePath As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images/HKB_Rampart_AttackTime.png")
            Dim strChartUrl As String = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''
            ''''''''''Fonts'''''''''''''''''''''''''''''
            ''''''''''''''''''''''''''''''''''''''''''''
            titleFont = New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.Pixel, 0, False)
            ' GraphicsUnit.Pixel makes these sizes exact pixels on the 640 by 440 image, instead
            ' of points scaled by resolution.
            textFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel, 0, False)

            Dim navy = ColorTranslator.FromHtml("#D3DFF0")
            Dim white = ColorTranslator.FromHtml("#FFFFFF")

            ''''''''''''''''''''''''''''''''''''''''''''
            ''''''''''Create Chart'''''''''''''''''''''
            ''''''''''''''''''''''''''''''''''''''''''''
            mychart = New Chart
            With mychart

                'define chart
                .ID = Control_ID & "_chart_TimeLanded_BarGraph"
                .AlternateText = "HKB Time Landed Bar Graph"
                .Width = 640
                .Height = 440

                'set chart properites
                .RenderType = RenderType.ImageTag
                .ImageType = ChartImageType.Png
                ' The image is written explicitly by SaveImage further down. This setting only
                ' matters if the control itself were rendered in a page.
                .ImageLocation = strFilePath
                .IsSoftShadows = True
                .AntiAliasing = AntiAliasingStyles.All


                'set backgorund and gradiant coloors and border.
                .BackColor = ColorTranslator.FromHtml("#000000")
                .BackSecondaryColor = ColorTranslator.FromHtml("#303030")

                .BorderSkin.SkinStyle = BorderSkinStyle.None
                .BorderWidth = "0"
                ' The background blends from BackColor at the top to BackSecondaryColor at the
                ' bottom.
                .BackGradientStyle = GradientStyle.TopBottom
                .BackImageWrapMode = ChartImageWrapMode.Tile
                .BackImageTransparentColor = Color.Black
                .BorderColor = Color.White

                'use pallet to set colors of chart series.
                .Palette = ChartColorPalette.None

                'create and define chart area
                .ChartAreas.Add(New ChartArea("ChartArea1"))
                .ChartAreas("ChartArea1").Name = "ChartArea1"
                .ChartAreas("ChartArea1").AlignmentOrientation = AreaAlignmentOrientations.Vertical
                .ChartAreas("ChartArea1").Area3DStyle.Enable3D = False
                .ChartAreas("ChartArea1").AxisY.TextOrientation = TextOrientation.Rotated270
                .ChartAreas("ChartArea1").AxisY.IntervalOffset = 1
                ' VariableCount lets the chart pick the X label interval from the available width
                ' instead of using a fixed step.
                .ChartAreas("ChartArea1").AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount
                .ChartAreas("ChartArea1").AxisX.LabelStyle.IsEndLabelVisible = True

                'Set the line color and width
                .ChartAreas("ChartArea1").AxisX.LineColor = ColorTranslator.FromHtml("#FFCC33")
                .ChartAreas("ChartArea1").AxisX.LineWidth = 2
                .ChartAreas("ChartArea1").AxisX.MajorGrid.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX.TitleForeColor = Color.White
                .ChartAreas("ChartArea1").AxisX.LabelStyle.ForeColor = Color.White
                .ChartAreas("ChartArea1").AxisY.LabelStyle.IsEndLabelVisible = True

                'Set the line color and width
                .ChartAreas("ChartArea1").AxisY.LineColor = ColorTranslator.FromHtml("#FFCC33")
                .ChartAreas("ChartArea1").AxisY.LineWidth = 2
                .ChartAreas("ChartArea1").AxisY.MajorGrid.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY.TitleForeColor = Color.White
                .ChartAreas("ChartArea1").AxisY.LabelStyle.ForeColor = Color.White

                .ChartAreas("ChartArea1").AxisX2.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisX2.LabelStyle.ForeColor = ColorTranslator.FromHtml("#FFFFFF")
                .ChartAreas("ChartArea1").AxisY2.LineColor = ColorTranslator.FromHtml("#606060")
                .ChartAreas("ChartArea1").AxisY2.LabelStyle.ForeColor = ColorTranslator.FromHtml("#FFFFFF")
                .ChartAreas("ChartArea1").Position.Auto = True
                ' Transparent so the chart's gradient background shows through the plotting area.
                .ChartAreas("ChartArea1").BackColor = Color.Transparent


                Dim counterTime As Integer = 0
                Dim labelVal(24) As String 'This is the header row. 
                Dim loopCount As Integer = 0
                Dim myCount As Integer = 0

                ' An upper bound of 23 gives 24 slots, one per value of DateTime.Hour (0 to 23).
                ' Integer elements already start at zero; the explicit assignments only make that
                ' visible.
                Dim arrcount(23) As Integer
                arrcount(0) = 0
                arrcount(1) = 0
                arrcount(2) = 0
                arrcount(3) = 0
                arrcount(4) = 0
                arrcount(5) = 0
                arrcount(6) = 0
                arrcount(7) = 0
                arrcount(8) = 0
                arrcount(9) = 0
                arrcount(10) = 0
                arrcount(11) = 0
                arrcount(12) = 0
                arrcount(13) = 0
                arrcount(14) = 0
                arrcount(15) = 0
                arrcount(16) = 0
                arrcount(17) = 0
                arrcount(18) = 0
                arrcount(19) = 0
                arrcount(20) = 0
                arrcount(21) = 0
                arrcount(22) = 0
                arrcount(23) = 0

                ' Each hour's text is reused as the series name suffix, the point's X value, its
                ' Name and the start of its visible label.
                Dim hourlabels(23) As String

                hourlabels(0) = "0"
                hourlabels(1) = "1"
                hourlabels(2) = "2"
                hourlabels(3) = "3"
                hourlabels(4) = "4"
                hourlabels(5) = "5"
                hourlabels(6) = "6"
                hourlabels(7) = "7"
                hourlabels(8) = "8"
                hourlabels(9) = "9"
                hourlabels(10) = "10"
                hourlabels(11) = "11"
                hourlabels(12) = "12"
                hourlabels(13) = "13"
                hourlabels(14) = "14"
                hourlabels(15) = "15"
                hourlabels(16) = "16"
                hourlabels(17) = "17"
                hourlabels(18) = "18"
                hourlabels(19) = "19"
                hourlabels(20) = "20"
                hourlabels(21) = "21"
                hourlabels(22) = "22"
                hourlabels(23) = "23"


                Dim Rampart_Array As Rampart.RampartJournalRampartRecord()
                ' The journal is read from disk on every call. If reading fails, the exception
                ' that surfaces here lands in this method's Catch, so no image is saved.
                Rampart_Array = Get_Rampart_Attack_TimeGraph()
                Dim MaxCount As Integer = Rampart_Array.Length
                Dim valuestr As String = Nothing
                Dim myCount2 As Integer = 0
                Dim valueint As Integer = 0

                Dim Rampart_Time As DateTime

                ' Worked example: records at 14:05, 14:50 and 2:10 give Hours 14, 14 and 2,
                ' leaving arrcount(14) = 2 and arrcount(2) = 1.
                For idx As Integer = 0 To MaxCount - 1
                    Rampart_Time = Rampart_Array(idx).Time
                    counterTime = Convert.ToInt32(Rampart_Time.Hour)

                    ' Hour can only be 0 to 23, so every record matches exactly one Case and none
                    ' is dropped.
                    Select Case counterTime
                        Case 0
                            arrcount(0) = (arrcount(0) + 1)
                        Case 1
                            arrcount(1) = (arrcount(1) + 1)
                        Case 2
                            arrcount(2) = (arrcount(2) + 1)
                        Case 3
                            arrcount(3) = (arrcount(3) + 1)
                        Case 4
                            arrcount(4) = (arrcount(4) + 1)
                        Case 5
                            arrcount(5) = (arrcount(5) + 1)
                        Case 6
                            arrcount(6) = (arrcount(6) + 1)
                        Case 7
                            arrcount(7) = (arrcount(7) + 1)
                        Case 8
                            arrcount(8) = (arrcount(8) + 1)
                        Case 9
                            arrcount(9) = (arrcount(9) + 1)
                        Case 10
                            arrcount(10) = (arrcount(10) + 1)
                        Case 11
                            arrcount(11) = (arrcount(11) + 1)
                        Case 12
                            arrcount(12) = (arrcount(12) + 1)
                        Case 13
                            arrcount(13) = (arrcount(13) + 1)
                        Case 14
                            arrcount(14) = (arrcount(14) + 1)
                        Case 15
                            arrcount(15) = (arrcount(15) + 1)
                        Case 16
                            arrcount(16) = (arrcount(16) + 1)
                        Case 17
                            arrcount(17) = (arrcount(17) + 1)
                        Case 18
                            arrcount(18) = (arrcount(18) + 1)
                        Case 19
                            arrcount(19) = (arrcount(19) + 1)
                        Case 20
                            arrcount(20) = (arrcount(20) + 1)
                        Case 21
                            arrcount(21) = (arrcount(21) + 1)
                        Case 22
                            arrcount(22) = (arrcount(22) + 1)
                        Case 23
                            arrcount(23) = (arrcount(23) + 1)
                    End Select
                Next

                Dim m As Integer = 0
                ' Each hour gets its own series holding one point, 24 series in all. Because the X
                ' values are strings, every point sits at the same index position. The 24 columns
                ' are therefore drawn side by side as one cluster, which is why each point carries
                ' its own hour label.
                For m = 0 To arrcount.Length - 1
                    If arrcount(m) = 0 Then arrcount(m) = 0


                    'Series
                    .Series.Add(New Series("Series_" & m))
                    ' Renamed to "Series_" plus the hour text. This equals the original "Series_"
                    ' & m only because hourlabels(m) is the plain number: m = 7 gives "Series_7"
                    ' both ways. A different label format such as "07" would break the lookups by
                    ' "Series_" & m on the following lines.
                    .Series("Series_" & m).Name = "Series_" & hourlabels(m)
                    .Series("Series_" & m).ChartType = SeriesChartType.Column
                    .Series("Series_" & m).ShadowColor = Color.Transparent
                    .Series("Series_" & m).ShadowOffset = 6
                    .Series("Series_" & m).ChartArea = "ChartArea1"

                    .Series("Series_" & m).XValueType = ChartValueType.String
                    .Series("Series_" & m).YValueType = ChartValueType.Int32
                    .Series("Series_" & m).BackGradientStyle = GradientStyle.None
                    .Series("Series_" & m).Font = textFont
                    ' One point per series: X is the hour text and Y is the number of records
                    ' counted for that hour.
                    .Series("Series_" & m).Points.AddXY(hourlabels(m), arrcount(m))

                    ' Points(0) is the point just added, since the series holds no other.
                    .Series("Series_" & m).Points(0).Name = hourlabels(m)
                    ' For example, hour 9 is labelled "9:00" above its column.
                    .Series("Series_" & m).Points(0).Label = hourlabels(m) & ":00"
                    .Series("Series_" & m).Points(0).LabelForeColor = Color.White
                    ' A single space blanks the shared X axis label under the cluster, leaving the
                    ' per-column labels to identify the hours.
                    .Series("Series_" & m).Points(0).AxisLabel = " "
                    .Series("Series_" & m).Points(0).BorderColor = ColorTranslator.FromHtml("#000000")
                    .Series("Series_" & m).Points(0).BorderWidth = 2

                    .Series("Series_" & m).IsValueShownAsLabel = True
                    .Series("Series_" & m).Sort(PointSortOrder.Descending, "AxisLabel")

                    .Series("Series_" & m)("DrawingStyle") = "Default"
                    .Series("Series_" & m)("PointWidth") = "2.0"
                Next

                Dim tmpTitle1 As New Title()
                With tmpTitle1
                    .Name = "Titles1"
                    .Alignment = ContentAlignment.BottomLeft
                    .Text = "Crawler page attacks" & " by time of day"
                    .Font = titleFont
                    .ForeColor = ColorTranslator.FromHtml("#FFFFFF")
                End With
                .Titles.Add(tmpTitle1)


            End With


            'Always set the style to "background-color:Black;" in order to use an image chart on diff background colors:
            mychart.Style.Add(HtmlTextWriterStyle.BackgroundColor, "Black")

            ''''''''''''''''''''''''''''''''''''''''''''
            ''''''''''Save Chart'''''''''''''''''''''''
            ''''''''''''''''''''''''''''''''''''''''''''
            SyncLock chartFileLock
                mychart.SaveImage(strFilePath, ChartImageFormat.Png)
            End SyncLock
            ' Setting the reference to Nothing afterwards keeps the Finally block from disposing
            ' the chart a second time on the success path.
            mychart.Dispose()

            'Release the chart object.
            mychart = Nothing

        Catch ex As Exception

        Finally
            ' Runs on both paths. After a failure it releases the chart and both fonts; after
            ' success only the fonts remain to release.
            If mychart IsNot Nothing Then
                mychart.Dispose()
            End If
            If titleFont IsNot Nothing Then
                titleFont.Dispose()
            End If
            If textFont IsNot Nothing Then
                textFont.Dispose()
            End If
        End Try

        Return RampartFilePath
    End Function
#End Region

#Region "Class: Get_Rampart_Attack_TimeGraph"
    ''' <summary>
    ''' Deserializes the journal XML from App_Data into a RampartJournal and returns its record
    ''' array. When opening or parsing fails, the Catch closes the reader but the journal stays
    ''' Nothing, so the Return line throws to the caller. Draw_Rampart_AttackTime_MultiSeries
    ''' absorbs that exception in its own Catch.
    ''' </summary>
    Public Function Get_Rampart_Attack_TimeGraph() As Rampart.RampartJournalRampartRecord()
        Dim reader As System.IO.StreamReader = Nothing
        Dim RampartJournal As Rampart.RampartJournal = Nothing
        Dim i As Integer = 0
        Try
            Dim FilePath As String
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")

            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Rampart.RampartJournal))
            ' The handlers let the serializer report elements and attributes that the
            ' RampartJournal type does not define. That content is skipped either way, and the
            ' handlers below take no action.
            AddHandler serializer.UnknownNode, New System.Xml.Serialization.XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New System.Xml.Serialization.XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            reader = New System.IO.StreamReader(FilePath)
            RampartJournal = New Rampart.RampartJournal
            RampartJournal = CType(serializer.Deserialize(reader), Rampart.RampartJournal)

            ' Closing right after deserializing releases the file handle before the method
            ' returns.
            If reader IsNot Nothing Then
                reader.Close()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If reader IsNot Nothing Then
                reader = Nothing
            End If

        Catch ex As Exception
            If reader IsNot Nothing Then
                reader.Close()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If reader IsNot Nothing Then
                reader = Nothing
            End If
        End Try

        Return RampartJournal.RampartRecord
    End Function

    ''' <summary>
    ''' No action: unknown elements are skipped without notice.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

#End Region


    '' End of the rampart graph report'''
End Class
End Namespace
