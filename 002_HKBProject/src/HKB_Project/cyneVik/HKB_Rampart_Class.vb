Imports System.Web
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace HKB_Project.cyneVik
''' <summary>
''' Handles the Rampart record file under App_Data\HKB and the log and image folders under
''' cyneVik\HKB, all resolved through Server.MapPath.
''' </summary>
Public Class HKB_Rampart_Class
#Region "Sub Classes"
    ''' <summary>
    ''' Filled from LandingJournel.xml by draw_Rampart_TimeGraph; it stays Nothing until a journal
    ''' has been read.
    ''' </summary>
    Private MyLandingJournel() As LandingJournelDataLandingJournel
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Makes the folders first, because the record file goes into App_Data\HKB, the graph into
    ''' cyneVik\HKB\images and any error into cyneVik\HKB\logs. The record file and the graph are
    ''' only made on a run where the record file is missing. Every path goes through
    ''' HttpContext.Current, so this has to run inside a request.
    ''' </summary>
    Public Function check_For_FilesAndFolders() As Boolean
        '################
        'Method Info:
        'This methid is used when we are first setting up the application.
        'The HKB sample bans an agent from our site called Yanga. 
        '
        '################
        '################
        'Step 1: Check to see if the app_data\HKB Rampart folder exists, if not create it.

        does_Folders_Exist()
        '################
        'Step 2: Check to see if the app_data\HKB\Rampart_RampartRecord.xml File exists, if not, create it.
        Dim result As Boolean
        Dim file_Exists As Boolean = True
        file_Exists = does_RampartRecord_XMLExist()
        If file_Exists = False Then
            make_RampartRecord_XMLFile()
            ' The graph is drawn here only when the record file has just been created; when the
            ' file already exists, nothing is drawn.
            draw_Rampart_TimeGraph()
            file_Exists = True
        End If
        '################
        result = does_RampartRecord_XMLExist()
        Return result
    End Function
#End Region
#Region "Check_For Functions"
    ''' <summary>
    ''' Creates App_Data, App_Data\HKB, cyneVik, cyneVik\HKB and the logs and images folders under
    ''' it, each only if it is missing. Existing folders and their contents are left as they are.
    ''' </summary>
    Private Function does_Folders_Exist() As Boolean
        '################
        'Method Info:
        'This method is used to check that the required folders exist. If they don't exist, then one will be generated.
        'cyneVik\HKB\logs - contains information on the things done with the HKB sample bot. 
        '
        '################
        'Step 1: Check to set that the Folder exist, if not, create them.
        Dim result As Boolean = False
        Dim MyFolder As String
        '################
        'Sub-Step 1: Check to see if the root app_data\ folder exists (this will be died in the Root's App_Data)
        Dim rootfolderinfo_Root As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/App_Data")
        rootfolderinfo_Root = New DirectoryInfo(MyFolder)

        If rootfolderinfo_Root.Exists = False Then
            Dim rootDir_Root As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir_Root = Nothing
        End If
        '################
        '################
        'Sub-Step 1: Check to see if the root App_Data\HKB\ folder exists.
        Dim rootfolderinfo_HKB As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/App_Data/HKB")
        rootfolderinfo_HKB = New DirectoryInfo(MyFolder)

        If rootfolderinfo_HKB.Exists = False Then
            Dim rootDir_HKB As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir_HKB = Nothing
        End If
        '################
        '################
        'Sub-Step 1: Check to see if the root cyneVik\ folder exists.
        Dim rootfolderinfo As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/cyneVik")
        rootfolderinfo = New DirectoryInfo(MyFolder)

        If rootfolderinfo.Exists = False Then
            Dim rootDir As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir = Nothing
        End If
        '################
        'Sub-Step 2: Check to see if the root cyneVik\HKB\ folder exists.
        Dim folderinfo_HKB As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
        folderinfo_HKB = New DirectoryInfo(MyFolder)

        If folderinfo_HKB.Exists = False Then
            Dim rootDir_HKB As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir_HKB = Nothing
        End If
        '################
        'Sub-Step 1: Check to see if the cyneVik\HKB\logs folder exists.
        Dim folderinfo_Logs As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs")
        folderinfo_Logs = New DirectoryInfo(MyFolder)

        If folderinfo_Logs.Exists = False Then
            Dim rootDir_Logs As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir_Logs = Nothing
        End If
        '################
        'Sub-Step 2: Check to see if the cyneVik\HKB\images folder exists.
        Dim folderinfo_Images As DirectoryInfo
        MyFolder = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
        folderinfo_Images = New DirectoryInfo(MyFolder)

        If folderinfo_Images.Exists = False Then
            Dim rootDir_Images As DirectoryInfo = Directory.CreateDirectory(MyFolder)
            rootDir_Images = Nothing
        End If
        '################
        rootfolderinfo_Root = Nothing
        rootfolderinfo_HKB = Nothing
        rootfolderinfo = Nothing
        folderinfo_HKB = Nothing
        folderinfo_Logs = Nothing
        folderinfo_Images = Nothing

        Return result


        '################
    End Function
    ''' <summary>
    ''' True only if the file exists. Its contents are not checked, so an empty or damaged file
    ''' still counts as present and setup does not recreate it.
    ''' </summary>
    Private Function does_RampartRecord_XMLExist() As Boolean
        '################
        'Method Info:
        'The does_RampartRecord_XMLExist Func is used to determine if the RampartRecord XML file exists.
        '
        '################
        'Step 1: Declare Variables (including setting delcared vars to a value if required)
        'Step 2: Check of the XML file exists.
        'Step 3: Return True/False depending on the Step Result.
        '################
        'Step 1: Declare Variables (including setting delcared vars to a value if required)
        Dim result As Boolean = False
        Dim MyFilePath As String
        '################
        '################
        'Step 2: Check of the XML file exists.
        Dim MyFileInfo As FileInfo
        MyFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")
        MyFileInfo = New FileInfo(MyFilePath)
        If MyFileInfo.Exists Then
            result = True
        Else
            result = False
        End If

        MyFileInfo = Nothing
        '################
        '################
        'Step 3: Return True/False depending on the Step Result.
        Return result
        '################
    End Function
    '################################
#End Region

    ''' <summary>
    ''' Writes a new record file holding one seeded record. The StreamWriter replaces any file
    ''' already at the path, and setup calls this only when the file is missing. Any failure is
    ''' appended to the error log, which needs the logs folder to exist first.
    ''' </summary>
    Private Sub make_RampartRecord_XMLFile()
        'Initialise.
        Try
            '################
            'Method Info:
            'This method is used to handle the writing of the HKB_Project\App_Data\HKB\RampartRecord.xml file.
            'Sub-Step 1: Build the class the data will be paloaded into.
            'Sub-Step 2: Write the data to the XML file.
            '################
            Dim myXMLPath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")
            '################
            'Step 2: Build the Serializer and Stream the File
            Dim rampart_Output As New RampartData
            rampart_Output.Version = "2.0.0"
            ' The upper bound is 0, so the array holds exactly one record.
            Dim myL1_Array(0) As RampartDataRampartRecord
            Dim myL1_Data As New RampartDataRampartRecord
            myL1_Data.AgentName = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            myL1_Data.Source_IPAddress = "91.205.124.9"
            myL1_Data.Country = "RU"
            myL1_Data.Type = "Email Harvester"
            myL1_Data.Notes = "Unknown intent, but suspected to be a email harvester"
            ' Starting at 1 means a freshly made file makes Get_RampartAttack_Count return 1.
            myL1_Data.Count = 1
            myL1_Array(0) = myL1_Data
            rampart_Output.RampartRecord = myL1_Array


            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(RampartData))
            Dim myWriter As StreamWriter

            myWriter = Nothing
            myWriter = New StreamWriter(myXMLPath)

            mySerializer.Serialize(myWriter, rampart_Output)
            myWriter.Close()
            myWriter = Nothing
            rampart_Output = Nothing

            '################
        Catch ex As Exception
            Record_Rampart_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub

    '################################
#Region "Draw_SampleCount_TimeGraph"
    ''' <summary>
    ''' Reads LandingJournel.xml, counts visits by hour of day and saves a 640 by 440 PNG bar chart
    ''' to cyneVik\HKB\images\RampartCount_TimeGraph.png.
    ''' </summary>
    Public Sub draw_Rampart_TimeGraph()
        '################
        'Sub Info: 
        'This Sub is used to create the timegraph for the HKB sample data. 
        '
        '################
        'Step 1: Define Variables
        'Step 2: Check to see what data there is that needs to be plotted.
        'Step 3: Check to see what data needs to be plotted. 
        'Step 4: Draw Bar for each hour of the day. 
        'Step 5: Save new TimeGraph as image to cyneVik\HKB\images
        '################
        'Step 1: Define Variables
        Dim MyHour As Integer = 0
        Dim MyMinute As Integer = 0
        Dim Now_Hour As Integer = 0
        Dim MyMaxHourCount As Integer = 0
        Dim myIISPath As String 'This is used to create the full path from IIS to the XMLfile
        Dim Now_Min As Integer = 0
        ' One counter for each hour of the day, index 0 to 23.
        Dim myHourCount(23) As Integer
        myHourCount(0) = 0
        myHourCount(1) = 0
        myHourCount(2) = 0
        myHourCount(3) = 0
        myHourCount(4) = 0
        myHourCount(5) = 0
        myHourCount(6) = 0
        myHourCount(7) = 0
        myHourCount(8) = 0
        myHourCount(9) = 0
        myHourCount(10) = 0
        myHourCount(11) = 0
        myHourCount(12) = 0
        myHourCount(13) = 0
        myHourCount(14) = 0
        myHourCount(15) = 0
        myHourCount(16) = 0
        myHourCount(17) = 0
        myHourCount(18) = 0
        myHourCount(19) = 0
        myHourCount(20) = 0
        myHourCount(21) = 0
        myHourCount(22) = 0
        myHourCount(23) = 0

        ' MyHour_DayCount is the same array as myHourCount, not a copy, so the counts added below
        ' are the ones the drawing loop reads back from myHourCount.
        Dim MyHour_DayCount() As Integer = myHourCount
        Dim x_Text(23) As String
        x_Text(0) = "0"
        x_Text(1) = "1"
        x_Text(2) = "2"
        x_Text(3) = "3"
        x_Text(4) = "4"
        x_Text(5) = "5"
        x_Text(6) = "6"
        x_Text(7) = "7"
        x_Text(8) = "8"
        x_Text(9) = "9"
        x_Text(10) = "10"
        x_Text(11) = "11"
        x_Text(12) = "12"
        x_Text(13) = "13"
        x_Text(14) = "14"
        x_Text(15) = "15"
        x_Text(16) = "16"
        x_Text(17) = "17"
        x_Text(18) = "18"
        x_Text(19) = "19"
        x_Text(20) = "20"
        x_Text(21) = "21"
        x_Text(22) = "22"
        x_Text(23) = "23"

        ' The layout below uses fixed pixel positions (axis at x 40 and y 387, labels at y 390 and
        ' 410) that assume this 640 by 440 size.
        Const SysWidth As Integer = 640 'intial width is 400
        Const SysHeight As Integer = 440 'intial height is 300
        Dim myAxisHeight As Integer = SysHeight - 115

        Dim MyJournelSize As Integer = 0
        Dim MyMajor_SpaceSteps As Integer = 5 'We had 4, which is good for values between 24 and 50
        Dim MyMaxWidth As Integer = 325 'This is the Max Area the bars can take up in the graph.

        '************Sub-Step 2: Check to see what data there is that needs to be plotted. ************
        Dim myStartPoint As Integer = 0

        '    '################
        myIISPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        ' If the journal cannot be read, the error is logged and the graph is still drawn, with
        ' all counts at zero and MyMaxWidth left at 325.
        Try
            Dim mySerializer As XmlSerializer
            Dim myXMLReader As XmlTextReader

            mySerializer = Nothing
            myXMLReader = Nothing

            mySerializer = New XmlSerializer(GetType(LandingJournelData))
            AddHandler mySerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler mySerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            myXMLReader = New XmlTextReader(myIISPath)
            Dim myLandingJournel_Array As New LandingJournelData
            Try
                myLandingJournel_Array = DirectCast(mySerializer.Deserialize(myXMLReader), LandingJournelData)
            Finally
                myXMLReader.Close()
            End Try

            ' The journal stays on the instance after the graph is drawn.
            MyLandingJournel = myLandingJournel_Array.LandingJournel
            MyJournelSize = MyLandingJournel.GetLength(0)

            For MyCounter1 As Integer = 0 To MyJournelSize - 1
                ' Hours come from the stored time as it is, with no time-zone conversion.
                Dim MyTime As DateTime = MyLandingJournel(MyCounter1).Time
                MyHour = Convert.ToInt32(MyTime.Hour)


                ' Hour is always 0 to 23, so exactly one case matches for each entry.
                Select Case MyHour
                    Case "0"
                        MyHour_DayCount(0) += 1
                        If MyHour_DayCount(0) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(0)
                        End If
                    Case "1"
                        MyHour_DayCount(1) += 1
                        If MyHour_DayCount(1) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(1)
                        End If
                    Case "2"
                        MyHour_DayCount(2) += 1
                        If MyHour_DayCount(2) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(2)
                        End If
                    Case "3"
                        MyHour_DayCount(3) += 1
                        If MyHour_DayCount(3) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(3)
                        End If
                    Case "4"
                        MyHour_DayCount(4) += 1
                        If MyHour_DayCount(4) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(4)
                        End If
                    Case "5"
                        MyHour_DayCount(5) += 1
                        If MyHour_DayCount(5) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(5)
                        End If
                    Case "6"
                        MyHour_DayCount(6) += 1
                        If MyHour_DayCount(6) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(6)
                        End If
                    Case "7"
                        MyHour_DayCount(7) += 1
                        If MyHour_DayCount(7) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(7)
                        End If
                    Case "8"
                        MyHour_DayCount(8) += 1
                        If MyHour_DayCount(8) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(8)
                        End If
                    Case "9"
                        MyHour_DayCount(9) += 1
                        If MyHour_DayCount(9) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(9)
                        End If
                    Case "10"
                        MyHour_DayCount(10) += 1
                        If MyHour_DayCount(10) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(10)
                        End If
                    Case "11"
                        MyHour_DayCount(11) += 1
                        If MyHour_DayCount(11) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(11)
                        End If
                    Case "12"
                        MyHour_DayCount(12) += 1
                        If MyHour_DayCount(12) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(12)
                        End If
                    Case "13"
                        MyHour_DayCount(13) += 1
                        If MyHour_DayCount(13) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(13)
                        End If
                    Case "14"
                        MyHour_DayCount(14) += 1
                        If MyHour_DayCount(14) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(14)
                        End If
                    Case "15"
                        MyHour_DayCount(15) += 1
                        If MyHour_DayCount(15) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(15)
                        End If
                    Case "16"
                        MyHour_DayCount(16) += 1
                        If MyHour_DayCount(16) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(16)
                        End If
                    Case "17"
                        MyHour_DayCount(17) += 1
                        If MyHour_DayCount(17) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(17)
                        End If
                    Case "18"
                        MyHour_DayCount(18) += 1
                        If MyHour_DayCount(18) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(18)
                        End If
                    Case "19"
                        MyHour_DayCount(19) += 1
                        If MyHour_DayCount(19) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(19)
                        End If
                    Case "20"
                        MyHour_DayCount(20) += 1
                        If MyHour_DayCount(20) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(20)
                        End If
                    Case "21"
                        MyHour_DayCount(21) += 1
                        If MyHour_DayCount(21) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(21)
                        End If
                    Case "22"
                        MyHour_DayCount(22) += 1
                        If MyHour_DayCount(22) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(22)
                        End If
                    Case "23"
                        MyHour_DayCount(23) += 1
                        If MyHour_DayCount(23) > MyMaxHourCount Then
                            MyMaxHourCount = MyHour_DayCount(23)
                        End If
                End Select
            Next

            ' Rounds the busiest hour up to a multiple of MyMajor_SpaceSteps. For example, 12
            ' visits gives Ceiling(2.4) * 5 = 15, and 15 stays 15.
            MyMaxWidth = Math.Ceiling(MyMaxHourCount / MyMajor_SpaceSteps) * MyMajor_SpaceSteps
            ' Rounding leaves a gap of 0 to 4 and myAxisHeight is 325, so one more step of 5 is
            ' always added here. A busiest hour of 12 gives 15, then 20. When every count is zero
            ' this turns 0 into 5, so the bar height division never divides by zero.
            If (MyMaxWidth - MyMaxHourCount) < myAxisHeight Then
                MyMaxWidth = MyMaxWidth + MyMajor_SpaceSteps
            End If

            myLandingJournel_Array = Nothing
        Catch ex As Exception
            Record_Rampart_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
        Dim MyBlock(24) As Brush
        Dim i As Integer = 0
        Dim bar_Height As Integer = 0
        Dim x_Spacing As Integer = 0
        Dim y_Spacing As Integer = 0
        Dim y_offset As Integer = 0
        Dim barWidth As Integer = 20
        Dim x_Offset As Integer = 23

        Dim height As Integer = 0
#Region "Draw Base Timegraph"
        '################
        'Define the TimeGraph Background and spacing
        Dim MyImage As New System.Drawing.Bitmap(SysWidth, SysHeight, Imaging.PixelFormat.Format32bppRgb)
        Dim myGraphics As Graphics = Graphics.FromImage(MyImage)
        myGraphics.Clear(Color.Black)
        myGraphics.SmoothingMode = SmoothingMode.HighQuality
        myGraphics.InterpolationMode = InterpolationMode.High
        myGraphics.CompositingQuality = CompositingQuality.HighQuality
        myGraphics.Clear(Color.Transparent)

        'Sometimes when this runs we get a funny JPG header...I also think it happens if we do too many at
        'the one time.
#End Region

        Dim Block_Counter As Integer = 0
        Dim TextY As Integer = 0

        '################################
#Region "Draw_Bars"

        Dim x As Integer = 0

        Dim MyColorBlend As New ColorBlend(2)
        Dim MyColour_1 As Color = ColorTranslator.FromHtml("#3399CC")
        Dim myColour_2 As Color = ColorTranslator.FromHtml("#3366FF")

        For Block_Counter = 0 To myHourCount.Length - 1
            ' Each step of MyMajor_SpaceSteps in MyMaxWidth takes 50 pixels. With MyMaxWidth at
            ' 20, a count of 12 becomes 12 * 50 / 4 = 150 pixels. If the journal could not be
            ' read, MyMaxWidth keeps 325 and every count is 0, so every bar is raised to the
            ' minimum below.
            bar_Height = CInt(myHourCount(Block_Counter) * 50 / (MyMaxWidth / MyMajor_SpaceSteps))
            ' Hours with no visits still get a 5-pixel bar, so every hour has a visible slot.
            If bar_Height < 5 Then bar_Height = 5
            '################################
            Dim a_Rectangle As New Rectangle(x_Offset * Block_Counter + 45, 385 - bar_Height, barWidth, bar_Height)
            Dim a_Brush As New LinearGradientBrush(a_Rectangle, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)

            ' Hours 0 to 5 and 20 to 23 share one colour pair, 6 to 7 and 18 to 19 share another,
            ' and 8 to 17 use a third.
            Select Case x_Text(Block_Counter)

                Case "0", "1", "2", "3", "4", "5"

                    MyColour_1 = ColorTranslator.FromHtml("#DAA520")
                    myColour_2 = ColorTranslator.FromHtml("#B88C1B")

                Case "6", "7"
                    MyColour_1 = ColorTranslator.FromHtml("#FFD700")
                    myColour_2 = ColorTranslator.FromHtml("#EFD700")

                Case "8", "9", "10", "11", "12", "13", "14", "15", "16", "17"

                    MyColour_1 = ColorTranslator.FromHtml("#EDC578")
                    myColour_2 = ColorTranslator.FromHtml("#E9B554")

                Case "18", "19"
                    MyColour_1 = ColorTranslator.FromHtml("#FFD700")
                    myColour_2 = ColorTranslator.FromHtml("#EFD700")

                Case "20", "21", "22", "23", "24"

                    MyColour_1 = ColorTranslator.FromHtml("#DAA520")
                    myColour_2 = ColorTranslator.FromHtml("#B88C1B")

            End Select


            MyColorBlend.Colors = New Color() {MyColour_1, myColour_2}
            MyColorBlend.Positions = New Single() {0.0F, 1.0F}

            ' This replaces the transparent colours the brush was created with, so each bar runs
            ' from MyColour_1 at its top to myColour_2 at its bottom.
            a_Brush.InterpolationColors = MyColorBlend

            myGraphics.FillRectangle(a_Brush, x_Offset * Block_Counter + 45, 385 - bar_Height, barWidth, bar_Height)
            draw_GraphText(myGraphics, x_Text(Block_Counter), 10, FontStyle.Regular, x_Offset * Block_Counter + 44 + (barWidth / 5), 390)

            '################################
            'Define Max Bar Height.
            If myHourCount(Block_Counter) = MyMaxHourCount Then

                draw_GraphText(myGraphics, myHourCount(Block_Counter).ToString(), 11, FontStyle.Regular, 0, 390 - bar_Height)

            End If
            '################################
            If myHourCount(Block_Counter) = MyMaxHourCount / 2 Then

                draw_GraphText(myGraphics, myHourCount(Block_Counter).ToString(), 11, FontStyle.Regular, 0, 390 - bar_Height)

            End If
            '################################    
            myGraphics.DrawLine(Pens.BlueViolet, 40, 10, 40, 387)
            myGraphics.DrawLine(Pens.BlueViolet, 40, 387, 600, 387)
            '################################
            a_Rectangle = Nothing
            a_Brush.Dispose()
            a_Brush = Nothing
        Next


        draw_GraphText(myGraphics, "0", 11, FontStyle.Regular, 0, 375)

        draw_GraphText(myGraphics, "[         US Morning Hours        ]", 8, FontStyle.Regular, 45, 410)
        draw_GraphText(myGraphics, "[            US Business Hours            ]", 8, FontStyle.Regular, 230, 410)
        draw_GraphText(myGraphics, "[  US Prime Time Hours ]", 8, FontStyle.Regular, 452, 410)
        draw_GraphText(myGraphics, "0 -", 12, FontStyle.Regular, 0, 375)
        draw_GraphText(myGraphics, "Rampart Protection by Time of Day", 11, FontStyle.Bold, 160, 20)
#End Region
        ' A failed save is logged but not reported to the caller.
        Try
            'Save New Image
            MyImage.Save(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images/RampartCount_TimeGraph.png"), Imaging.ImageFormat.Png)
        Catch ex As Exception
            Record_Rampart_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

        ' The Graphics is released before the bitmap it draws on.
        myGraphics.Dispose()
        MyImage.Dispose()
        '################################
    End Sub

    Private Sub draw_GraphText(ByVal myGraphics As Graphics, ByVal myText As String, ByVal mySize As Single, ByVal myStyle As FontStyle, ByVal x As Single, ByVal y As Single)
        Using myFont As New Font("Arial", mySize, myStyle)
            myGraphics.DrawString(myText, myFont, Brushes.White, x, y)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Sums the Count of every record. Returns 0 when the file cannot be read or parsed, and that
    ''' failure is not logged.
    ''' </summary>
    Public Function Get_RampartAttack_Count() As Integer
        '################
        'Method Info:
        'This method is used to get the Total number of rampart attacks that have been recorded. 
        '
        '################
        'Step 1: Declare Vars
        Dim result As Integer
        Dim firstCounter_Array As Integer = 0
        Dim myLoop_Size As Integer = 0
        Dim myIISPath As String
        Dim rampart_RampartRecord() As RampartDataRampartRecord
        '################
        '################
        'Step 2: Get the Loop Counters for the data file.
        '################
        myIISPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")
        Dim mySerializer As XmlSerializer
        Dim myXMLReader As XmlTextReader
        mySerializer = New XmlSerializer(GetType(RampartData))
        AddHandler mySerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
        AddHandler mySerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

        Try
            'Deserialize the Data
            myXMLReader = New XmlTextReader(myIISPath)
            Dim RampartRecord_Array As New RampartData
            Try
                RampartRecord_Array = DirectCast(mySerializer.Deserialize(myXMLReader), RampartData)
            Finally
                myXMLReader.Close()
            End Try
            myXMLReader = Nothing
            rampart_RampartRecord = RampartRecord_Array.RampartRecord
            myLoop_Size = rampart_RampartRecord.GetLength(0)

            '################################
            'Read and total the counts.
            Dim myInteger As Integer = 0
            Dim myTotal As Integer = 0
            For firstCounter_Array = 0 To myLoop_Size - 1

                myInteger = CInt(rampart_RampartRecord(firstCounter_Array).Count)
                myTotal = myTotal + myInteger

            Next
            result = myTotal
        Catch ex As Exception

        End Try

        '################################
        Return result
    End Function
    ''' <summary>
    ''' Returns the short date, in the server's culture format, of the last record in file order,
    ''' which is not necessarily the latest date. Returns Nothing when the file cannot be read or
    ''' holds no records.
    ''' </summary>
    Public Function get_Rampart_LastAttack_Date() As String
        '################
        'Method Info:
        'Get the last date a sample was taken.  
        '
        '################
        '################################
        'Step 1: Declare Vars
        Dim result As String = Nothing
        Dim firstCounter_Array As Integer = 0
        Dim myLoop_Size As Integer = 0
        Dim myIISPath As String
        Dim myArray() As RampartDataRampartRecord
        '################################
        '################################
        'Step 2: Read the file and get the last date. 
        '################################
        myIISPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")
        'Form the method that will serialize the xml data file
        Dim mySerializer As New XmlSerializer(GetType(RampartData))
        AddHandler mySerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
        AddHandler mySerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)
        Dim myXMLReader As XmlTextReader
        Try
            'Deserialize the Data
            myXMLReader = New XmlTextReader(myIISPath)
            Dim myArray_Array As New RampartData
            Try
                myArray_Array = DirectCast(mySerializer.Deserialize(myXMLReader), RampartData)
            Finally
                myXMLReader.Close()
            End Try
            myXMLReader = Nothing
            myArray = myArray_Array.RampartRecord
            myLoop_Size = myArray.GetLength(0)
            '################################
            'Read the date of the last record.
            Dim myInteger As Integer = 0
            Dim myTotal As Integer = 0

            result = myArray((myLoop_Size - 1)).Date.ToShortDateString

            myArray_Array = Nothing

        Catch ex As Exception

        End Try

        '################################
        Return result
    End Function

#Region "'XML Serialize Unknown/Missing Nodes"
    ' Ignore unknown nodes and/or attributes.  
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub

#End Region

    '################################
#Region "Record_HKB_StolesDir_Error"

    ''' <summary>
    ''' Appends one entry per call and creates the file if it is missing. The logs folder must
    ''' already exist. If the write fails, the error is dropped.
    ''' </summary>
    Private Sub Record_Rampart_Error(ByVal ErrorMessage As String, ByVal StackTrace As String)
        Try
            '################
            'Method Info:
            'This method is used to record any rampart errors in cyneVik\HKB\logs\HKB_Rampart_Errors.txt
            'File.
            '################
            'Step 1: Get the file path for the file the error is to be recorded in.
            Dim filePath As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_Rampart_Errors.txt")
            '################
            'Step 2: Get the time and date.
            Dim RecordDateField As DateTime = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim RecordTimeField As DateTime = CDate(DateTime.Now.ToString("HH:mm:ss"))
            '################
            'Step 3: Stream the data to the end of the file.
            Dim oWrite As StreamWriter
            oWrite = New StreamWriter(filePath, True)
            ' Each entry takes two lines: the message, then the stack trace in square brackets.
            oWrite.WriteLine(RecordDateField & " - " & RecordTimeField & ": " & ErrorMessage & vbNewLine & "[" & StackTrace & "]")
            oWrite.Flush()
            oWrite.Close()
            oWrite = Nothing
            '################
        Catch ex As Exception
            'The error log itself cannot be written; nothing more can be done here.
        End Try

    End Sub
#End Region
End Class
End Namespace
