Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.Page
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Point
Imports System.Drawing.Drawing2D.ColorBlend
Imports System.Drawing.Drawing2D.LinearGradientBrush
Imports System.Drawing.ColorTranslator


Namespace HKB_Project.cyneVik
''' <summary>
''' Every path in this class is resolved with HttpContext.Current.Server.MapPath, so its methods
''' must run during an ASP.NET request; outside one HttpContext.Current is Nothing and the call
''' throws. The arrays below keep the last data read by the methods that fill them.
''' </summary>
Public Class HKB_Landings_Class
    'HKB_Landings_Class.vb - Class to service Landings

#Region "Classwide Variables"

    Dim MySearchEngine() As SearchCountDataSearchEngine               'Holds the Search Engines array in memory
    Dim MyLandingRecord() As LandingRecordDataLandingRecord
    Dim MyLandingPageKeywords() As Landing_Keyword_DataLanding_Record
    Dim MyLandingJournel() As LandingJournelDataLandingJournel

#End Region '========================================================================================================================

#Region "Called from other pages/methods in this class"

    ''' <summary>
    ''' Creates whichever of the three XML stores is missing. Files that already exist are left as
    ''' they are, whatever they contain.
    ''' </summary>
    Public Function CheckForFilesAndFolders() As Boolean
        'Check for the XML files supposed to be dropped by the installer'
        '  Created 2009-06-30
        does_Folders_Exist()                                                        'Call to check existance of Data folders

        Dim mLandingCountXMLExist As Boolean = True
        Dim mLandingRecordXMLExist As Boolean = True
        Dim mLandingJournelXMLExist As Boolean = True

        'Check for and if needed LandingCount.XML
        mLandingCountXMLExist = does_LandingCount_XMLExist()

        If mLandingCountXMLExist = False Then                                       'IF the file does not exist, create it. '
            make_LandingCount_XMLFile()
            mLandingCountXMLExist = True
        End If

        'Check for and if needed LandingRecord.XML
        mLandingRecordXMLExist = does_LandingRecord_XMLExist()

        If mLandingRecordXMLExist = False Then                                      'IF the file does not exist, create it. '
            make_LandingRecord_XMLFile()
            mLandingRecordXMLExist = True
        End If

        'Check for and if needed LandingJournel.XML
        mLandingJournelXMLExist = does_LandingJournel_XMLExist()

        If mLandingJournelXMLExist = False Then                                      'IF the file does not exist, create it. '
            make_LandingJournel_XMLFile()
            ' The journal must be written before the graph is drawn, because
            ' draw_LandingTime_Graph reads it. The image is drawn here only when the journal has
            ' just been created, so the graph file exists from the first run onward.
            draw_LandingTime_Graph()
            mLandingJournelXMLExist = True
        End If

    End Function

    Public Function get_LandingCount_FileSize() As Long
        'Get the files size if it exists
        '  Created 2009-07-13

        Try
            Dim m_status As Long = 0                                                    'Set to 0 = file does not exist '      
            Dim m_Full_FilePath As String                                               'Stores the full file path of the file to save

            'File Location '
            m_Full_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
            Dim m_file_info As New FileInfo(m_Full_FilePath)
            ' Length is in bytes. Dividing by 1024 gives a Double that CLng rounds to the nearest
            ' whole kilobyte, ties to even. Example: 1536 bytes gives 2, 2560 bytes gives 2, and
            ' 512 bytes or fewer gives 0. If the file is missing, Length throws, the error is
            ' logged and the function returns 0.
            m_status = CLng(m_file_info.Length / 1024)

            m_file_info = Nothing

            get_LandingCount_FileSize = m_status

        Catch ex As Exception
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Function

    Public Function get_LandingJournel_FileSize() As Long
        'Get the files size if it exists
        '  Created 2009-07-13

        Try
            Dim m_status As Long = 0                                                    'Set to 0 = file does not exist '      
            Dim m_Full_FilePath As String                                               'Stores the full file path of the file to save

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
            ' Same rounding as get_LandingCount_FileSize: whole kilobytes, ties to even. A missing
            ' file is logged and returns 0.
            m_status = CLng(m_file_info.Length / 1024)

            m_file_info = Nothing

            get_LandingJournel_FileSize = m_status

        Catch ex As Exception
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Function
    Public Function get_LandingKeyword_FileSize() As Long
        'Get the files size if it exists
        '  Created 2009-07-13

        Try
            Dim m_status As Long = 0                                                    'Set to 0 = file does not exist '      
            Dim m_Full_FilePath As String                                               'Stores the full file path of the file to save

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")
            Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
            ' LandingKeyword.xml is not one of the files CheckForFilesAndFolders creates, so while
            ' it is missing every call here logs an error and returns 0.
            m_status = CLng(m_file_info.Length / 1024)

            m_file_info = Nothing

            get_LandingKeyword_FileSize = m_status

        Catch ex As Exception
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Function
    Public Function get_LandingRecord_FileSize() As Long
        'Get the files size if it exists
        '  Created 2009-07-13

        Try
            Dim m_status As Long = 0                                                    'Set to 0 = file does not exist '      
            Dim m_Full_FilePath As String                                               'Stores the full file path of the file to save

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
            Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
            ' Same rounding as get_LandingCount_FileSize; a missing file is logged and returns 0.
            m_status = CLng(m_file_info.Length / 1024)

            m_file_info = Nothing

            get_LandingRecord_FileSize = m_status

        Catch ex As Exception
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Function

    Public Function get_StartDate() As Date
        'Gets the start Date of statistics collection '
        '  Created 2009-10-26

        Dim m_Full_FilePath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
        Dim m_file_info As New FileInfo(m_Full_FilePath)

        ' The start of collection is taken as the creation time of LandingCount.xml, so the date
        ' follows whatever created that file; make_LandingCount_XMLFile writes it with every count
        ' at zero. For a missing file FileInfo returns a fixed default time rather than throwing.
        get_StartDate = m_file_info.CreationTime


    End Function

    Public Function get_TotalLanding_Count() As Integer
        'Gets the Total Ad Search Engine Hit count '
        '  Created 2009-06-26
        Dim m_Full_FilePath As String = Nothing
        Dim m_serializer As XmlSerializer
        Dim m_reader As System.IO.StreamReader = Nothing
        Dim m_AddCountData As SearchCountData
        Dim m_status As Integer = 0
        Dim n As Integer
        Dim c As Integer = 0

        Try

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
            m_serializer = New XmlSerializer(GetType(SearchCountData))

            'Add Event Handlers for unexpected XML files'
            AddHandler m_serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler m_serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            'Open the File '
            m_reader = New System.IO.StreamReader(m_Full_FilePath)

            'Read and Deserialize the XML file.'
            m_AddCountData = New SearchCountData
            ' Deserialize reads the whole file before the reader is closed, and the engine array
            ' is then kept in MySearchEngine for this instance.
            m_AddCountData = CType(m_serializer.Deserialize(m_reader), SearchCountData)
            If m_reader IsNot Nothing Then
                m_reader.Close()
            End If

            MySearchEngine = m_AddCountData.SearchEngine                    'Use MySearchEngine to hold the array in memory
            ' n is the number of engines read from the file; 0 gives a total of 0.
            n = MySearchEngine.GetLength(0)

            c = 0
            For i As Integer = 0 To (n - 1)
                ' Count is stored as a string (make_LandingCount_XMLFile writes "0"), so a value
                ' that is not a whole number throws here.
                c = CInt(MySearchEngine(i).Count)
                ' The sum uses checked Integer arithmetic; passing Integer.MaxValue throws into
                ' the Catch below.
                m_status = m_status + c
            Next

            If m_reader IsNot Nothing Then
                m_reader.Close()

                m_reader.Dispose()
            End If

            If m_reader IsNot Nothing Then

                m_reader = Nothing
            End If

        Catch ex As Exception
            ' Failures here are logged. The function returns whatever had been summed before
            ' the error, or 0 if the file could not be read.
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
            If m_reader IsNot Nothing Then
                m_reader.Close()
                m_reader.Dispose()
            End If

            If m_reader IsNot Nothing Then

                m_reader = Nothing
            End If
        End Try

        get_TotalLanding_Count = m_status

    End Function


    Public Sub draw_LandingTime_Graph()
        'Create an Sites flow image 640 pixels wide by 440 pixels high for Users search paths
        '  called from: MyUserVisits.aspx.vb
        '  Created 2009-08-04

        Dim mSearchPathCount(23) As Integer                                                     'Hold the landing count for each hour
        ' Each of the 24 slots is one hour of the day, 0 to 23; a new Integer array in VB already
        ' holds zeros.
        mSearchPathCount(0) = 0
        mSearchPathCount(1) = 0
        mSearchPathCount(2) = 0
        mSearchPathCount(3) = 0
        mSearchPathCount(4) = 0
        mSearchPathCount(5) = 0
        mSearchPathCount(6) = 0
        mSearchPathCount(7) = 0
        mSearchPathCount(8) = 0
        mSearchPathCount(9) = 0
        mSearchPathCount(10) = 0
        mSearchPathCount(11) = 0
        mSearchPathCount(12) = 0
        mSearchPathCount(13) = 0
        mSearchPathCount(14) = 0
        mSearchPathCount(15) = 0
        mSearchPathCount(16) = 0
        mSearchPathCount(17) = 0
        mSearchPathCount(18) = 0
        mSearchPathCount(19) = 0
        mSearchPathCount(20) = 0
        mSearchPathCount(21) = 0
        mSearchPathCount(22) = 0
        mSearchPathCount(23) = 0
        ' Used both as the text under each bar and as the key that picks the bar colors.
        Dim mGraphTimes(23) As String                                                       'The hour slots for the graph (row per hour)
        mGraphTimes(0) = "0"
        mGraphTimes(1) = "1"
        mGraphTimes(2) = "2"
        mGraphTimes(3) = "3"
        mGraphTimes(4) = "4"
        mGraphTimes(5) = "5"
        mGraphTimes(6) = "6"
        mGraphTimes(7) = "7"
        mGraphTimes(8) = "8"
        mGraphTimes(9) = "9"
        mGraphTimes(10) = "10"
        mGraphTimes(11) = "11"
        mGraphTimes(12) = "12"
        mGraphTimes(13) = "13"
        mGraphTimes(14) = "14"
        mGraphTimes(15) = "15"
        mGraphTimes(16) = "16"
        mGraphTimes(17) = "17"
        mGraphTimes(18) = "18"
        mGraphTimes(19) = "19"
        mGraphTimes(20) = "20"
        mGraphTimes(21) = "21"
        mGraphTimes(22) = "22"
        mGraphTimes(23) = "23"
        Dim mImage_Width As Integer = 640                                                       'PageWidth
        Dim mImage_Height As Integer = 440                                                      'PageHeight
        ' 440 - 115 = 325. It only serves as the threshold in the rounding step after counting.
        Dim mTick_Max As Integer = mImage_Height - 115                                          'Maximum hit on a given row'
        ' Starting value; it stays 325 if the journal cannot be read.
        Dim mTick_Rows As Integer = 325                                                         'Graph scale'

        'Time Scale Variables
        Dim mHit_Time_Hours As Integer = 0
        Dim mX_Offset As Integer = 0                                                            'Width of a row (1 row each hour of day)'
        Dim mX_label(24) As String                                                              'The hour label on the graph
        ' The rounding step for mTick_Rows and the divisor of mTick_Rows in the bar height
        ' formula.
        Dim mBarHight_Max As Integer = 5                                                        'Number of pixals per Hour    '

        'Used to calc the graph each time the day begins anew               '
        Dim Grid_Inversing As Integer = 0
        Dim TotalBlueBars As Integer = 0
        Dim TotalCurrentCount As Integer = 0
        Dim TotalCurrent_Year1 As Integer = 0

        'Reads XML files of Complete Sites Visited for HKB Site'
        Dim m_reader As System.IO.StreamReader = Nothing                                        'Holds File stream to read XML fle '

        Try
            'Stream in XML File via loading into memory '
            Dim mFull_FilePath1 As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim mSerializer1 As New XmlSerializer(GetType(LandingJournelData))

            AddHandler mSerializer1.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler mSerializer1.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_reader = New System.IO.StreamReader(mFull_FilePath1)
            Dim m_LandingJournelData As New LandingJournelData
            m_LandingJournelData = CType(mSerializer1.Deserialize(m_reader), LandingJournelData)

            If m_reader IsNot Nothing Then m_reader.Close()

            MyLandingJournel = m_LandingJournelData.LandingJournel                              'Set Array in Memeory to XML Array

            ' This is the number of journal entries, not bars. Each entry counts as one landing
            ' whatever its Count field holds, so the seed entry from make_LandingJournel_XMLFile
            ' shows as one landing in the hour the file was made.
            TotalBlueBars = MyLandingJournel.GetLength(0)

            'Loop though the XML File and count each landing in the slot of its hour'
            For n As Integer = 0 To (TotalBlueBars - 1)

                Dim mJournelTime As Date = MyLandingJournel(n).Time                             'Set Time From XML file

                ' Hour is always 0 to 23, so the Select below places every entry, and
                ' Grid_Inversing ends as the largest hourly count.
                mHit_Time_Hours = Convert.ToInt32(mJournelTime.Hour)                             'Get My time Hour Variables

                ' bar chart algorithm to place hours of landings on graph'
                Select Case mHit_Time_Hours

                    Case Is = 0
                        mSearchPathCount(0) = mSearchPathCount(0) + 1                           'Add to Array element Count 
                        If mSearchPathCount(0) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(0)                                'save count
                        End If
                    Case Is = 1
                        mSearchPathCount(1) = mSearchPathCount(1) + 1                           'Add to Array element Count 
                        If mSearchPathCount(1) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(1)                                'save count
                        End If
                    Case Is = 2
                        mSearchPathCount(2) = mSearchPathCount(2) + 1                           'Add to Array element Count 
                        If mSearchPathCount(2) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(2)                                'save count
                        End If
                    Case Is = 3
                        mSearchPathCount(3) = mSearchPathCount(3) + 1                           'Add to Array element Count 
                        If mSearchPathCount(3) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(3)                                'save count
                        End If
                    Case Is = 4
                        mSearchPathCount(4) = mSearchPathCount(4) + 1                           'Add to Array element Count 
                        If mSearchPathCount(4) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(4)                                'save count
                        End If
                    Case Is = 5
                        mSearchPathCount(5) = mSearchPathCount(5) + 1                           'Add to Array element Count 
                        If mSearchPathCount(5) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(5)                                'save count
                        End If
                    Case Is = 6
                        mSearchPathCount(6) = mSearchPathCount(6) + 1                           'Add to Array element Count 
                        If mSearchPathCount(6) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(6)                                'save count
                        End If
                    Case Is = 7
                        mSearchPathCount(7) = mSearchPathCount(7) + 1                           'Add to Array element Count 
                        If mSearchPathCount(7) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(7)                                'save count
                        End If
                    Case Is = 8
                        mSearchPathCount(8) = mSearchPathCount(8) + 1                           'Add to Array element Count 
                        If mSearchPathCount(8) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(8)                                'save count
                        End If
                    Case Is = 9
                        mSearchPathCount(9) = mSearchPathCount(9) + 1                           'Add to Array element Count 
                        If mSearchPathCount(9) > Grid_Inversing Then                            'if count > then max so far
                            Grid_Inversing = mSearchPathCount(9)                                'save count
                        End If
                    Case Is = 10
                        mSearchPathCount(10) = mSearchPathCount(10) + 1                         'Add to Array element Count 
                        If mSearchPathCount(10) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(10)                               'save count
                        End If
                    Case Is = 11
                        mSearchPathCount(11) = mSearchPathCount(11) + 1                         'Add to Array element Count 
                        If mSearchPathCount(11) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(11)                               'save count
                        End If
                    Case Is = 12
                        mSearchPathCount(12) = mSearchPathCount(12) + 1                         'Add to Array element Count 
                        If mSearchPathCount(12) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(12)                               'save count
                        End If
                    Case Is = 13
                        mSearchPathCount(13) = mSearchPathCount(13) + 1                         'Add to Array element Count 
                        If mSearchPathCount(13) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(13)                               'save count
                        End If
                    Case Is = 14
                        mSearchPathCount(14) = mSearchPathCount(14) + 1                         'Add to Array element Count 
                        If mSearchPathCount(14) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(14)                               'save count
                        End If
                    Case Is = 15
                        mSearchPathCount(15) = mSearchPathCount(15) + 1                         'Add to Array element Count 
                        If mSearchPathCount(15) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(15)                               'save count
                        End If
                    Case Is = 16
                        mSearchPathCount(16) = mSearchPathCount(16) + 1                         'Add to Array element Count 
                        If mSearchPathCount(16) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(16)                               'save count
                        End If
                    Case Is = 17
                        mSearchPathCount(17) = mSearchPathCount(17) + 1                         'Add to Array element Count 
                        If mSearchPathCount(17) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(17)                               'save count
                        End If
                    Case Is = 18
                        mSearchPathCount(18) = mSearchPathCount(18) + 1                         'Add to Array element Count 
                        If mSearchPathCount(18) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(18)                               'save count
                        End If
                    Case Is = 19
                        mSearchPathCount(19) = mSearchPathCount(19) + 1                         'Add to Array element Count 
                        If mSearchPathCount(19) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(19)                               'save count
                        End If
                    Case Is = 20
                        mSearchPathCount(20) = mSearchPathCount(20) + 1                         'Add to Array element Count 
                        If mSearchPathCount(20) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(20)                               'save count
                        End If
                    Case Is = 21
                        mSearchPathCount(21) = mSearchPathCount(21) + 1                         'Add to Array element Count 
                        If mSearchPathCount(21) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(21)                               'save count
                        End If
                    Case Is = 22
                        mSearchPathCount(22) = mSearchPathCount(22) + 1                         'Add to Array element Count 
                        If mSearchPathCount(22) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(22)                               'save count
                        End If
                    Case Is = 23
                        mSearchPathCount(23) = mSearchPathCount(23) + 1                         'Add to Array element Count 
                        If mSearchPathCount(23) > Grid_Inversing Then                           'if count > then max so far
                            Grid_Inversing = mSearchPathCount(23)                               'save count
                        End If

                End Select

            Next

            ' Rounds the busiest hour's count up to a multiple of mBarHight_Max, so 12 becomes 15.
            ' The difference tested next is always 0 to 4, which is below mTick_Max of 325, so
            ' another 5 is always added and 12 ends as 20. An empty journal gives 0, then 5. If
            ' reading the journal fails, this step is skipped and mTick_Rows keeps its starting
            ' 325, a divisor of 65 in the bar height.
            mTick_Rows = CInt(Math.Ceiling(Grid_Inversing / mBarHight_Max) * mBarHight_Max)     'Set to nearest mBarHight_Max
            If (mTick_Rows - Grid_Inversing) < mTick_Max Then
                mTick_Rows = mTick_Rows + mBarHight_Max
            End If

            If m_reader IsNot Nothing Then m_reader.Close()

            If m_reader IsNot Nothing Then

                m_reader.Dispose()
            End If

            If m_reader IsNot Nothing Then

                m_reader = Nothing
            End If

        Catch ex As Exception
            If m_reader IsNot Nothing Then
                m_reader.Close()
                m_reader.Dispose()
            End If

            If m_reader IsNot Nothing Then

                m_reader = Nothing
            End If

            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

        'Create the graph image and set the size'
        Dim m_Bars_Color2(24) As Brush
        ' 640 by 440 pixels; the plot area drawn below runs from x 40 to 600 and from y 10 to 387.
        Dim m_background_Image As New Bitmap(mImage_Width, mImage_Height, Imaging.PixelFormat.Format32bppRgb)
        Dim Canvas As Graphics = Graphics.FromImage(m_background_Image)

        Canvas.Clear(Color.Black)

        Canvas.SmoothingMode = SmoothingMode.HighQuality
        Canvas.InterpolationMode = InterpolationMode.High
        Canvas.CompositingQuality = CompositingQuality.HighQuality

        Canvas.Clear(Color.Transparent)

        'Create Graph Box, y axix & x axis for time'
        'Time Line'
        Dim mX_Grid As Integer = 0
        Dim mBoxWidth As Integer = 23                                                           'Width of Graph column '
        Dim mTime_Bar_Height As Integer = 20                                                    'Height of Graph column '
        Dim mBarHights As Integer = 0                                                           'Will hold hight of bar '
        Dim mShadowBarColor As New SolidBrush(Color.Black)
        Dim mBarOverColor As New SolidBrush(Color.White)
        Dim linearBrush As LinearGradientBrush
        Dim linearBrushBounds As Rectangle
        Dim blend As New System.Drawing.Drawing2D.ColorBlend(2)
        Dim blue As Color = ColorTranslator.FromHtml("#3399CC")
        Dim white As Color = ColorTranslator.FromHtml("#3366FF")
        Dim mFont8 As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim mFont10 As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        Dim mFont10Bold As New System.Drawing.Font("Arial", 10, FontStyle.Bold)
        Dim mFont11 As New System.Drawing.Font("Arial", 11, FontStyle.Regular)

        For mX_Grid = 0 To (mSearchPathCount.Length - 1)

            ' Bar height in pixels is count*50 divided by (mTick_Rows / 5). Example: a busiest
            ' hour of 12 gives mTick_Rows 20, a divisor of 4 and a 150-pixel bar; an hour with 3
            ' gives 37.5, which CInt rounds to the even value 38. mTick_Rows is always at least
            ' the busiest count plus 5 after a successful read, so no bar reaches 250 pixels and
            ' the tallest top stays below y 135.
            mBarHights = CInt((mSearchPathCount(mX_Grid) * 50) / (mTick_Rows / mBarHight_Max))  'Normalize the bar hights     '
            ' An hour with no landings still gets a 5-pixel stub, so every hour column stays
            ' visible.
            If mBarHights < 5 Then mBarHights = 5                                               'to ensure min bar size'
            ' Column pitch is mBoxWidth (23) and each bar is mTime_Bar_Height (20) wide, leaving a
            ' 3-pixel gap. Hour h starts at x = 23*h + 45, so hour 23 spans 574 to 594, inside the
            ' x axis that ends at 600. Bars grow upward from y 385, two pixels above the axis at
            ' 387.
            linearBrushBounds = New Rectangle(mBoxWidth * mX_Grid + 45, 385 - mBarHights, mTime_Bar_Height, mBarHights) 'Draw Bar
            ' LinearGradientBrush throws on a rectangle with zero height, so the 5-pixel minimum
            ' above also keeps these bounds valid for an hour with no landings. The two
            ' transparent colors are replaced through InterpolationColors before the brush is
            ' used.
            linearBrush = New LinearGradientBrush(linearBrushBounds, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)

            'Set Colors for bar
            Select Case (mGraphTimes(mX_Grid))

                Case Is = 0
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 1
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 2
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 3
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 4
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 5
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 6
                    blue = ColorTranslator.FromHtml("#FFD700")
                    white = ColorTranslator.FromHtml("#EFD700")
                Case Is = 7
                    blue = ColorTranslator.FromHtml("#FFD700")
                    white = ColorTranslator.FromHtml("#EFD700")
                Case Is = 8
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 9
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 10
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 11
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 12
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 13
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 14
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 15
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 16
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 17
                    blue = ColorTranslator.FromHtml("#EDC578")
                    white = ColorTranslator.FromHtml("#E9B554")
                Case Is = 18
                    blue = ColorTranslator.FromHtml("#FFD700")
                    white = ColorTranslator.FromHtml("#EFD700")
                Case Is = 19
                    blue = ColorTranslator.FromHtml("#FFD700")
                    white = ColorTranslator.FromHtml("#EFD700")
                Case Is = 20
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 21
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 22
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
                Case Is = 23
                    blue = ColorTranslator.FromHtml("#DAA520")
                    white = ColorTranslator.FromHtml("#B88C1B")
            End Select


            'May use the Blend color blender to assign multi color stype bar slocks 
            blend.Colors = New Color() {blue, white}
            blend.Positions = New Single() {0.0F, 1.0F}
            linearBrush.InterpolationColors = blend
            ' Fills the same rectangle the brush was built on, so the gradient spans exactly the
            ' bar.
            Canvas.FillRectangle(linearBrush, mBoxWidth * mX_Grid + 45, 385 - mBarHights, mTime_Bar_Height, mBarHights)
            ' The label x is 23*h + 44 + 20/5, so hour 0 prints at 48; y 390 puts it just below
            ' the axis at 387.
            Canvas.DrawString(mGraphTimes(mX_Grid), mFont10, _
                              Brushes.White, CSng((mBoxWidth * mX_Grid + 44) + mTime_Bar_Height / 5), 390)
            ' Only the busiest hour or hours get their count printed, in the left margin level
            ' with the bar top. Hours that tie for the maximum print the same text at the same
            ' spot.
            If mSearchPathCount(mX_Grid) = Grid_Inversing Then
                'Draw numbers on graph '
                Canvas.DrawString(mSearchPathCount(mX_Grid).ToString, mFont11, _
                                   Brushes.White, 0, CInt(390 - mBarHights))
            End If

            ' Grid_Inversing / 2 is a Double, so an hour is labelled here only when the maximum is
            ' even and the count is exactly half of it. Example: a maximum of 12 labels hours with
            ' 6; a maximum of 13 labels none.
            If mSearchPathCount(mX_Grid) = (Grid_Inversing / 2) Then
                'Draw numbers on graph '
                Canvas.DrawString(mSearchPathCount(mX_Grid).ToString, mFont11, _
                                   Brushes.White, 0, CInt(390 - mBarHights))
            End If

            'Set the Vertical and Horizontal line for graph'
            Canvas.DrawLine(Pens.BlueViolet, 40, 10, 40, 387)
            Canvas.DrawLine(Pens.BlueViolet, 40, 387, 600, 387)
            linearBrushBounds = Nothing
            linearBrush.Dispose()
            linearBrush = Nothing

        Next

        ' y 375 puts the 11-point zero beside the bar baseline at 385.
        Canvas.DrawString("0", mFont11, _
                                   Brushes.White, 0, 375)

        Canvas.DrawString("[         US Morning Hours        ]", mFont8, _
                                  Brushes.White, 45, 410)

        ' Starts at x 230, beside the start of the hour-8 column (23*8 + 45 = 229).
        Canvas.DrawString("[            US Business Hours            ]", mFont8, _
                                  Brushes.White, 230, 410)

        ' Starts at x 452, just left of the hour-18 column at 459.
        Canvas.DrawString("[  US Prime Time Hours ]", mFont8, _
                                  Brushes.White, 452, 410)
        Canvas.DrawString("0 -", mFont11, _
                          Brushes.White, 0, 375)

        'Draw Title on graph '
        Canvas.DrawString("Search Engine Page Landings by Time of Day", mFont10Bold, _
                          Brushes.White, 140, 20)

        'Save image and cleanup the Bitmap
        Try
            'File Location '
            m_background_Image.Save(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images/HKB_LandingCount_TimeGraph.png"), ImageFormat.Png)
        Catch ex As Exception
            ' A failed save is logged. The bitmap is disposed here and set to Nothing so the
            ' check below skips a second dispose.
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
            m_background_Image.Dispose()
            m_background_Image = Nothing
        End Try

        If Canvas IsNot Nothing Then
            Canvas.Dispose()
        End If

        mFont8.Dispose()
        mFont10.Dispose()
        mFont10Bold.Dispose()
        mFont11.Dispose()

        If m_background_Image IsNot Nothing Then

            m_background_Image.Dispose()
        End If

        'Release the GDI+ objects created by this method'
        Canvas = Nothing
        m_background_Image = Nothing

        Exit Sub

    End Sub

#End Region '========================================================================================================================

#Region "File System Checks"

    ''' <summary>
    ''' Creates each folder only when it is missing, parents before children. Errors are logged, but
    ''' logging itself needs the logs folder made here, so a failure before that point is lost.
    ''' </summary>
    Private Function does_Folders_Exist() As Boolean
        'Check for the HKB data folders
        '  Created 2009-06-24
        Dim m_status As Boolean = False                    'Set to false = There is no file system error
        Dim m_full_filepath As String = Nothing

        Try

            Dim m_folder_info_Data As DirectoryInfo
            Dim m_folder_info_Data_HKB As DirectoryInfo
            Dim m_folder_info_cyneVik As DirectoryInfo
            Dim m_folder_info_cyneVik_HKB As DirectoryInfo
            Dim m_log_folder_cyneVik As DirectoryInfo
            Dim m_log_folder_cyneVik_HKB_Images As DirectoryInfo

            'Create App_Data folder.

            m_full_filepath = HttpContext.Current.Server.MapPath("~/App_Data")   'Check for Data Directory'
            m_folder_info_Data = New DirectoryInfo(m_full_filepath)

            If (m_folder_info_Data.Exists = False) Then

                Dim m_new_dir_Data As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)   'No Data Folder Found, Create new Data directory'
                m_new_dir_Data = Nothing
            End If

            'Create App_Data/Hkb folder.
            m_full_filepath = HttpContext.Current.Server.MapPath("~/App_Data/HKB")   'Check for Data/HKB Directory'
            m_folder_info_Data_HKB = New DirectoryInfo(m_full_filepath)

            If (m_folder_info_Data_HKB.Exists = False) Then

                Dim m_new_dir_Data_HKB As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)   'No Data Folder Found, Create new Data directory'
                m_new_dir_Data_HKB = Nothing
            End If

            'Create cyneVik folder.
            m_full_filepath = HttpContext.Current.Server.MapPath("~/cyneVik")    'Check for cyneVik Directory'
            m_folder_info_cyneVik = New DirectoryInfo(m_full_filepath)

            If (m_folder_info_cyneVik.Exists = False) Then

                Dim m_new_dir_cyneVik As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)  'No cyneVik Folder Found, Create new cyneVik directory'
                m_new_dir_cyneVik = Nothing
            End If

            'Create cyneVik/HKB folder.
            m_full_filepath = HttpContext.Current.Server.MapPath("~/cyneVik/HKB")    'Check for cyneVik/HKB Directory'
            m_folder_info_cyneVik_HKB = New DirectoryInfo(m_full_filepath)

            If (m_folder_info_cyneVik_HKB.Exists = False) Then

                Dim m_new_dir_cyneVik_HKB As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)  'No cyneVik/HKB Folder Found, Create new cyneVik/HKB directory'
                m_new_dir_cyneVik_HKB = Nothing
            End If

            'Create cyneVik/HKB/logs folder.
            m_full_filepath = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs")    'Check for cyneVik/HKB/logs Directory'
            m_log_folder_cyneVik = New DirectoryInfo(m_full_filepath)

            If (m_log_folder_cyneVik.Exists = False) Then

                Dim m_new_log_folder_cyneVik As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)  'No cyneVik/HKB/logs Folder Found, Create new cyneVik directory'
                m_new_log_folder_cyneVik = Nothing
            End If

            'Create cyneVik/HKB/images folder.
            m_full_filepath = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")    'Check for cyneVik/HKB/images Directory'
            m_log_folder_cyneVik_HKB_Images = New DirectoryInfo(m_full_filepath)

            If (m_log_folder_cyneVik_HKB_Images.Exists = False) Then

                Dim m_new_log_folder_cyneVik_HKB_Images As DirectoryInfo = Directory.CreateDirectory(m_full_filepath)  'No cyneVik/HKB/images Folder Found, Create new cyneVik directory'
                m_new_log_folder_cyneVik_HKB_Images = Nothing
            End If


            'Cleanup Code
            m_folder_info_Data = Nothing
            m_folder_info_Data_HKB = Nothing
            m_folder_info_cyneVik = Nothing
            m_folder_info_cyneVik_HKB = Nothing
            m_log_folder_cyneVik = Nothing
            m_log_folder_cyneVik_HKB_Images = Nothing

            does_Folders_Exist = m_status

        Catch ex As Exception
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Function

#End Region '========================================================================================================================

#Region "XML Serialization"

    ''' <summary>
    ''' Only existence is checked; a file that is present but empty or malformed counts as existing
    ''' and is not recreated.
    ''' </summary>
    Private Function does_LandingCount_XMLExist() As Boolean
        'Check to see if the LandingCount.xml file exist
        '  Returns true of the file exists.
        '  Created 2009-06-24

        Dim m_status As Boolean = False                                             'Set Status to false for file not exist'
        Dim m_Full_FilePath As String = Nothing                                     'Stores the full file path of the file to save

        'File Location '
        m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
        Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
        If m_file_info.Exists Then                                                              'Check for File Existing
            m_status = True
        Else
            m_status = False
        End If

        m_file_info = Nothing

        does_LandingCount_XMLExist = m_status

    End Function

    Private Function does_LandingRecord_XMLExist() As Boolean
        'Check to see if the LandingRecord.xml file exist
        '  Returns true of the file exists.
        '  Created 2009-06-25

        Dim m_status As Boolean = False                                             'Set Status to false for file not exist'
        Dim m_Full_FilePath As String = Nothing                                     'Stores the full file path of the file to save

        'File Location '
        m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
        Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
        If m_file_info.Exists Then                                                              'Check for File Existing
            m_status = True
        Else
            m_status = False
        End If

        m_file_info = Nothing

        does_LandingRecord_XMLExist = m_status

    End Function

    Private Function does_LandingJournel_XMLExist() As Boolean
        'Check to see if the LandingJournel.xml file exist
        '  Returns true of the file exists.
        '  Created 2009-06-26

        Dim m_status As Boolean = False                                             'Set Status to false for file not exist'
        Dim m_Full_FilePath As String = Nothing                                     'Stores the full file path of the file to save

        'File Location '
        m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        Dim m_file_info As New System.IO.FileInfo(m_Full_FilePath)
        If m_file_info.Exists Then                                                              'Check for File Existing
            m_status = True
        Else
            m_status = False
        End If

        m_file_info = Nothing

        does_LandingJournel_XMLExist = m_status

    End Function

    ''' <summary>
    ''' Writes a fresh store with 16 engines, each at count 0, under Version "2.0.0".
    ''' </summary>
    Public Sub make_LandingCount_XMLFile()
        'Creates and Initialises the LandingCount.xml File
        '   Created 2009-06-30

        Dim m_Full_FilePath As String = Nothing                     'Used to hold the XML File System Full path+name
        Dim m_writer As System.IO.StreamWriter = Nothing
        Dim m_searchEngine1 As SearchCountDataSearchEngine
        Dim m_searchEngine2 As SearchCountDataSearchEngine
        Dim m_searchEngine3 As SearchCountDataSearchEngine
        Dim m_searchEngine4 As SearchCountDataSearchEngine
        Dim m_searchEngine5 As SearchCountDataSearchEngine
        Dim m_searchEngine6 As SearchCountDataSearchEngine
        Dim m_searchEngine7 As SearchCountDataSearchEngine
        Dim m_searchEngine8 As SearchCountDataSearchEngine
        Dim m_searchEngine9 As SearchCountDataSearchEngine
        Dim m_searchEngine10 As SearchCountDataSearchEngine
        Dim m_searchEngine11 As SearchCountDataSearchEngine
        Dim m_searchEngine12 As SearchCountDataSearchEngine
        Dim m_searchEngine13 As SearchCountDataSearchEngine
        Dim m_searchEngine14 As SearchCountDataSearchEngine
        Dim m_searchEngine15 As SearchCountDataSearchEngine
        Dim m_searchEngine16 As SearchCountDataSearchEngine
        Dim m_SearchEngine() As SearchCountDataSearchEngine               'Holds the Search Engines array in memory
        Dim m_serializer As XmlSerializer
        Dim m_LandingCountData As SearchCountData

        Try

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
            m_LandingCountData = New SearchCountData()

            'File Version '
            m_LandingCountData.Version = "2.0.0"

            'Search Engine Listings '

            m_searchEngine1 = New SearchCountDataSearchEngine()
            m_searchEngine1.Name = "alexa.com"
            ' Counts are stored as strings; get_TotalLanding_Count converts each with CInt, so
            ' every Count must stay a whole number.
            m_searchEngine1.Count = CStr(0)

            m_searchEngine2 = New SearchCountDataSearchEngine()
            m_searchEngine2.Name = "aol.com"
            m_searchEngine2.Count = CStr(0)

            m_searchEngine3 = New SearchCountDataSearchEngine()
            m_searchEngine3.Name = "ask.com"
            m_searchEngine3.Count = CStr(0)

            m_searchEngine4 = New SearchCountDataSearchEngine()
            m_searchEngine4.Name = "baidu.com"
            m_searchEngine4.Count = CStr(0)

            m_searchEngine5 = New SearchCountDataSearchEngine()
            m_searchEngine5.Name = "bing.com"
            m_searchEngine5.Count = CStr(0)

            m_searchEngine6 = New SearchCountDataSearchEngine()
            m_searchEngine6.Name = "cuil.com"
            m_searchEngine6.Count = CStr(0)

            m_searchEngine7 = New SearchCountDataSearchEngine()
            m_searchEngine7.Name = "doubleclick.com"
            m_searchEngine7.Count = CStr(0)

            m_searchEngine8 = New SearchCountDataSearchEngine()
            m_searchEngine8.Name = "excite.com"
            m_searchEngine8.Count = CStr(0)

            m_searchEngine9 = New SearchCountDataSearchEngine()
            m_searchEngine9.Name = "google.com"
            m_searchEngine9.Count = CStr(0)

            m_searchEngine10 = New SearchCountDataSearchEngine()
            m_searchEngine10.Name = "other.com"
            m_searchEngine10.Count = CStr(0)

            m_searchEngine11 = New SearchCountDataSearchEngine()
            m_searchEngine11.Name = "sogou.com"
            m_searchEngine11.Count = CStr(0)

            m_searchEngine12 = New SearchCountDataSearchEngine()
            m_searchEngine12.Name = "superpages.com"
            m_searchEngine12.Count = CStr(0)

            m_searchEngine13 = New SearchCountDataSearchEngine()
            m_searchEngine13.Name = "voila.fr"
            m_searchEngine13.Count = CStr(0)

            m_searchEngine14 = New SearchCountDataSearchEngine()
            m_searchEngine14.Name = "yahoo.com"
            m_searchEngine14.Count = CStr(0)

            m_searchEngine15 = New SearchCountDataSearchEngine()
            m_searchEngine15.Name = "yandex.com"
            m_searchEngine15.Count = CStr(0)

            m_searchEngine16 = New SearchCountDataSearchEngine()
            m_searchEngine16.Name = "yellowpages.com"
            m_searchEngine16.Count = CStr(0)

            Dim m_searchEngine17 As New SearchCountDataSearchEngine()
            m_searchEngine17.Name = "exalead.com"
            m_searchEngine17.Count = CStr(0)

            ' Listed in alphabetical order of Name; the total in get_TotalLanding_Count does not
            ' depend on the order.
            m_SearchEngine = New SearchCountDataSearchEngine() {m_searchEngine1, _
                                                                m_searchEngine2, _
                                                                m_searchEngine3, _
                                                                m_searchEngine4, _
                                                                m_searchEngine5, _
                                                                m_searchEngine6, _
                                                                m_searchEngine7, _
                                                                m_searchEngine8, _
                                                                m_searchEngine9, _
                                                                m_searchEngine10, _
                                                                m_searchEngine11, _
                                                                m_searchEngine12, _
                                                                m_searchEngine13, _
                                                                m_searchEngine14, _
                                                                m_searchEngine15, _
                                                                m_searchEngine16, _
                                                                m_searchEngine17}

            m_LandingCountData.SearchEngine = m_SearchEngine

            'Serialize All data colleced above to a file'
            m_serializer = New XmlSerializer(GetType(SearchCountData))

            'Create an instance of the XmlSeriaizer for the new File'
            m_serializer = Nothing
            m_serializer = New XmlSerializer(GetType(SearchCountData))

            ' StreamWriter opened with only a path overwrites an existing file, so calling this
            ' Public method directly resets every engine count to zero.
            m_writer = New System.IO.StreamWriter(m_Full_FilePath)
            m_serializer.Serialize(m_writer, m_LandingCountData)
            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then
                m_writer = Nothing
            End If

        Catch ex As Exception
            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then
                m_writer = Nothing
            End If

            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a fresh store holding one seed record stamped with the current date and time.
    ''' </summary>
    Public Sub make_LandingRecord_XMLFile()
        'Creates and Initialises the LandingRecord.xml File
        '   Created 2009-06-30
        '
        Dim m_Full_FilePath As String = Nothing                     'Used to hold the XML File System Full path+name
        Dim m_writer As System.IO.StreamWriter = Nothing
        Dim m_LandingRecord As LandingRecordDataLandingRecord
        Dim m_LandingRecords() As LandingRecordDataLandingRecord            'Holds the LandingRecords_Class records
        Dim m_serializer As XmlSerializer
        Dim m_LandingRecordData As LandingRecordData


        Try

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")

            'Start Landing listing '
            m_LandingRecordData = New LandingRecordData()

            'File Version '
            m_LandingRecordData.Version = "2.0.0"

            'Search Engine Listings '

            m_LandingRecord = New LandingRecordDataLandingRecord()
            m_LandingRecord.LandingPage = "/"

            m_LandingRecord.SearchEngine = "google.com"

            m_LandingRecord.Keyword_String = "[starter string]"

            ' CDate of a date-only string gives midnight of the current day.
            m_LandingRecord.Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))

            ' CDate of a time-only string keeps just the time of day, with the default minimum
            ' date as its date part.
            m_LandingRecord.Time = CDate(DateTime.Now.ToString("HH:mm:ss"))
            m_LandingRecord.Count = 1
            m_LandingRecord.Index = 1

            m_LandingRecords = New LandingRecordDataLandingRecord() {m_LandingRecord}
            m_LandingRecordData.LandingRecord = m_LandingRecords

            'Serialize All data and write toi file'

            m_serializer = New XmlSerializer(GetType(LandingRecordData))

            'Create an instance of the XmlSeriaizer for the new File'
            m_serializer = Nothing
            m_serializer = New XmlSerializer(GetType(LandingRecordData))
            ' Overwrites an existing LandingRecord.xml, replacing all its records with the single
            ' seed record.
            m_writer = New System.IO.StreamWriter(m_Full_FilePath)

            m_serializer.Serialize(m_writer, m_LandingRecordData)

            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then

                m_writer = Nothing
            End If

        Catch ex As Exception
            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then

                m_writer = Nothing
            End If

            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Sub

    Public Sub make_LandingJournel_XMLFile()
        'Creates and Initialises the LandingJournel.xml File
        '   Created 2009-06-30
        '
        Dim m_Full_FilePath As String = Nothing                     'Used to hold the XML File System Full path+name
        Dim m_writer As System.IO.StreamWriter = Nothing
        Dim m_Landingjournel As LandingJournelDataLandingJournel
        Dim m_LandingJournels() As LandingJournelDataLandingJournel            'Holds the LandingJournels_Class records
        Dim m_serializer As XmlSerializer
        Dim m_LandingJournelData As LandingJournelData

        Try

            'File Location '
            m_Full_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")

            'Start Landing listing '
            m_LandingJournelData = New LandingJournelData()

            'File Version '
            m_LandingJournelData.Version = "2.0.0"

            'Search Engine Listings '

            m_Landingjournel = New LandingJournelDataLandingJournel()

            m_Landingjournel.LandingPage = "/"

            m_Landingjournel.SearchEngine = "google.com"

            m_Landingjournel.Keyword_String = "starter seed string"

            m_Landingjournel.Raw_Data = "http://cynevik.net"

            m_Landingjournel.Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))

            ' draw_LandingTime_Graph uses only the Hour of this field, so the seed entry lands in
            ' the slot of the hour the file was made.
            m_Landingjournel.Time = CDate(DateTime.Now.ToString("HH:mm:ss"))

            ' Count and Index are 0 here while the LandingRecord seed uses 1; the graph ignores
            ' Count and counts every entry.
            m_Landingjournel.Count = 0

            m_Landingjournel.Index = 0

            m_Landingjournel.Source_IPAddress = "0.0.0.0"

            ' draw_LandingTime_Graph calls GetLength on this array after reading it back, and the
            ' seed entry gives it a one-element array to read.
            m_LandingJournels = New LandingJournelDataLandingJournel() {m_Landingjournel}

            m_LandingJournelData.LandingJournel = m_LandingJournels

            'Serialize All data and write toi file'

            m_serializer = New XmlSerializer(GetType(LandingJournelData))

            'Create an instance of the XmlSeriaizer for the new File'
            m_serializer = Nothing
            m_serializer = New XmlSerializer(GetType(LandingJournelData))
            ' Overwrites an existing LandingJournel.xml, replacing every journal entry with the
            ' single seed entry.
            m_writer = New System.IO.StreamWriter(m_Full_FilePath)

            m_serializer.Serialize(m_writer, m_LandingJournelData)

            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then
                m_writer = Nothing
            End If

        Catch ex As Exception
            If m_writer IsNot Nothing Then
                m_writer.Close()

                m_writer.Dispose()
            End If

            If m_writer IsNot Nothing Then
                m_writer = Nothing
            End If
            record_LandingClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' With this handler empty, unknown elements are skipped and deserialization continues.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, _
                                          ByVal e As System.Xml.Serialization.XmlNodeEventArgs)

        'Unknown Node in XML document'

    End Sub
    ''' <summary>
    ''' Unknown attributes are skipped the same way and deserialization continues.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, _
                                              ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)

        Dim attr As System.Xml.XmlAttribute = e.Attr

        'Unknown Attribute in XML document'

    End Sub

#End Region '========================================================================================================================

#Region "Error Handling"

    ''' <summary>
    ''' Writes to cyneVik/HKB/logs/HKB_Landing_Class_Errors.txt. If that folder is missing or the
    ''' write fails, the error is dropped silently. Most methods in this class send trapped errors
    ''' here.
    ''' </summary>
    Private Sub record_LandingClass_Error(m_ErrorMessage As String, m_StackTrace As String)
        'Traps the Errors that occur within the HKB_Landings_Class.vb Class,
        '         then formats them and places them into a txt file with Date & Time'
        '  Created 2008-5-12

        Dim mfull_filepath As String
        Dim mErrorTimeStamp_Date As Date
        Dim mErrorTimeStamp_Time As Date
        Dim swLogFile As System.IO.StreamWriter

        Try
            'Create Paths to files
            mfull_filepath = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_Landing_Class_Errors.txt")

            'Fill in TimeStamps'
            mErrorTimeStamp_Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            mErrorTimeStamp_Time = CDate(DateTime.Now.ToString("HH:mm:ss"))

            ' True opens the log in append mode, so entries accumulate; nothing here trims the
            ' file.
            swLogFile = New System.IO.StreamWriter(mfull_filepath, True)
            ' CStr of the date-only value gives the short date and CStr of the time-only value
            ' gives only the time, both in the server's culture. Each entry is the timestamp and
            ' message on one line, then the stack trace in brackets on the next.
            swLogFile.WriteLine(CStr(mErrorTimeStamp_Date) & " - " & CStr(mErrorTimeStamp_Time) & ": " & m_ErrorMessage _
                                & vbCrLf & "[" & m_StackTrace & "]")

            swLogFile.Flush()
            swLogFile.Close()
            swLogFile = Nothing


        Catch ex As Exception
            'The error log itself cannot be written; nothing more can be done here
        End Try
    End Sub
#End Region '========================================================================================================================

End Class
End Namespace
