Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web
Imports System.Web.HttpContext
Imports System.Threading
Namespace HKB_Project
''' <summary>
''' Records crawler visits per landing page into SearchBotRecord.xml on a background thread. The
''' lock is Shared, so only one thread in this application domain reads and rewrites the file at a
''' time.
''' </summary>
Public Class HKB_Capture_Crawler_Update_SearchBotRecord_Proc

    'PURPOSE: TO Record Page View data into XML so that one can break out what are the most common Bots/SpiDers AND frequency of visits
    'NOTES:
    'Path: ~/App_Data/HKB/SearchBotRecord.xml 

    Private Shared ReadOnly m_SyncRoot As New Object
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    Private m_SearchBot_Name As String
    Private m_SearchBot_NameVersion As String
    Private m_SearchBot_Version As String
    Private m_SearchBot_HelpUrl As String
    Private m_LandingPage As String
    Private m_RawData As String
    Private m_Source_IPAddress As String

    ''' <summary>
    ''' Runs on the request thread. The paths are resolved here because HttpContext.Current is not
    ''' available on the worker thread. Each call copies its arguments onto a new instance, so
    ''' concurrent calls do not share field values.
    ''' </summary>
    Public Sub update_SearchBotRecord_XML(ByVal p_SearchBot_Name As String, ByVal p_SearchBot_NameVersion As String, ByVal p_SearchBot_Version As String, ByVal p_SearchBot_HelpUrl As String, ByVal p_LandingPage As String, ByVal p_RawData As String, ByVal p_Source_IPAddress As String)
        Dim t As Thread
        Dim x As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
        x.m_DataLocation = Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
        x.m_ErrorLog_Path = Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        x.m_SearchBot_Name = p_SearchBot_Name
        x.m_SearchBot_NameVersion = p_SearchBot_NameVersion
        x.m_SearchBot_Version = p_SearchBot_Version
        x.m_SearchBot_HelpUrl = p_SearchBot_HelpUrl
        x.m_LandingPage = p_LandingPage
        x.m_RawData = p_RawData
        x.m_Source_IPAddress = p_Source_IPAddress
        t = New System.Threading.Thread(AddressOf x.update_SearchBot_Record_XML_ThreadProc)
        t.Name = "update_SearchBotRecord"
        t.IsBackground = True
        t.Start()
    End Sub
    Private Sub update_SearchBot_Record_XML_ThreadProc()
        Dim reader As StreamReader = Nothing 'INSTANTIATE IO OBJECTS
        Dim writer1 As StreamWriter = Nothing 'INSTANTIATE IO OBJECTS
        Dim writer2 As StreamWriter = Nothing 'INSTANTIATE IO OBJECTS
        Dim lock_taken As Boolean = False
        Try
            Monitor.Enter(m_SyncRoot, lock_taken)
            Dim changes_to_save As Boolean = False
            ' Both values round-trip through a string, so CurrentDate holds only the date and
            ' CurrentTime holds only the time of day.
            Dim CurrentDate As Date = System.DateTime.Now.ToString("yyyy-MM-dd")
            Dim CurrentTime As Date = System.DateTime.Now.ToString("HH:mm:ss")
            Dim serializer1 As New XmlSerializer(GetType(SearchBot_Record_Data)) 'INSTANTIATE CLASS SERIALIZER -
            AddHandler serializer1.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer1.UnknownAttribute, AddressOf serializer_UnknownAttribute
            reader = New StreamReader(m_DataLocation) 'LOAD THE XML ELEMENT(s)
            Dim records As SearchBot_Record_Data = Nothing 'INSTANTIATE CONTAINER CLASS FOR UNSERIALIZED DESERIALIZED XML ELEMENT(s)
            records = New SearchBot_Record_Data
            records = DirectCast(serializer1.Deserialize(reader), SearchBot_Record_Data) 'UNSERIALIZE THE XML FILE.
            ' The read handle is closed before a StreamWriter opens the same path for writing.
            If reader IsNot Nothing Then reader.Close() 'CLOSE ...
            Dim searchBotList As SearchBot_Record_DataSearchbot_Record() = Nothing 'INSTANTIATE TEMP ARRAY
            searchBotList = records.Searchbot_Record '#MOVE ALL SEARCHBOTS FROM CONTAINER CLASS TO TEMP ARRAY SearchBot_Record_DataSearchbot_Record
            Dim searchBotCount As Integer = searchBotList.Length 'GET THE COUNT OF AS 'X' NUMBER OF SearchBot WORDs
            Dim dataArray As SearchBot_Record_DataSearchbot_RecordBot_VisitData() = Nothing 'INSTANTIATE TEMP ARRAY
            Dim dataArraySize As Integer = 0 'INITIALIZE
            Dim dataArray_new As SearchBot_Record_DataSearchbot_RecordBot_VisitData() = Nothing 'INSTANTIATE TEMP ARRAY
            Dim dataArray_new_size As Integer = 0 'INITIALIZE
            Dim new_searchBot_index As Integer = 0
            Dim previous_totalCount As Integer = 0 'INITIALIZE

            Dim v_Landing_Page As String = Nothing
            Dim v_RawData As String = Nothing
            Dim v_Source_IPAddress As String = Nothing
            Dim v_Visit_Date As Date
            Dim v_Visit_Time As Date

            Dim PageCount As Integer = 0
            Dim crawlerFrequency As String = "annual"

            ' Only a crawler already in the file, matched case-insensitively on Bot_NameVersion,
            ' is examined. An unknown crawler, or a matched one with no Bot_VisitData entries,
            ' leaves changes_to_save False, so nothing is written.
            For c = 0 To searchBotCount - 1

                PageCount = 0 'INITIALIZE TO BLANK COUNTER
                dataArray = searchBotList(c).Bot_VisitData
                dataArraySize = dataArray.Length
                If 0 = String.Compare(m_SearchBot_NameVersion, searchBotList(c).Bot_NameVersion, True) Then
                    'LOOP THROUGH VisitData TO COMPARE LANDING PAGES
                    For i = 0 To dataArraySize - 1
                        v_Landing_Page = dataArray(i).Landing_Page
                        v_RawData = dataArray(i).RawData
                        v_Source_IPAddress = dataArray(i).Source_IPAddress
                        v_Visit_Date = dataArray(i).Visit_Date
                        v_Visit_Time = dataArray(i).Visit_Time
                        ' A PageCount that is not numeric throws here and is written to the error
                        ' log.
                        PageCount = CInt(dataArray(i).PageCount)
                        'IDENTIFY IF LANDING PAGE EXIST
                        '   IF YES THEN:    INCREMENT PageCount DATA
                        '                   INCREMENT TOTALCOUNT DATA
                        '                   RECALCULATE Crawler_Frequency DATA
                        If 0 = String.Compare(m_LandingPage, v_Landing_Page, True) Then
                            changes_to_save = False
                            PageCount = PageCount + 1 'INCREMENT BY ONE 
                            'SET A NEW DATA-VALUES FOR LANDING PAGE
                            dataArray(i).Landing_Page = v_Landing_Page
                            dataArray(i).RawData = m_RawData
                            dataArray(i).Source_IPAddress = m_Source_IPAddress
                            dataArray(i).Visit_Date = CurrentDate
                            dataArray(i).Visit_Time = CurrentTime
                            dataArray(i).PageCount = CStr(PageCount)
                            'RE-CALCULATE Crawler Frequency
                            crawlerFrequency = calculate_Crawler_Frequency(v_Visit_Date, v_Visit_Time, CurrentDate, CurrentTime)
                            searchBotList(c).Bot_Version = m_SearchBot_Version
                            ' TotalCount is stored as text, so it is parsed, incremented and
                            ' written back, for example "41" becomes "42".
                            searchBotList(c).TotalCount = CStr(CDbl(searchBotList(c).TotalCount) + 1)
                            searchBotList(c).Frequency = crawlerFrequency
                            searchBotList(c).Bot_VisitData = dataArray
                            records.Searchbot_Record = searchBotList
                            'SAVE ALL CHANGES. THEN EXIT SUB
                            Dim serializer2 As New XmlSerializer(GetType(SearchBot_Record_Data))
                            AddHandler serializer2.UnknownNode, AddressOf serializer_UnknownNode
                            AddHandler serializer2.UnknownAttribute, AddressOf serializer_UnknownAttribute
                            ' StreamWriter(path) truncates the file, and the whole record set is
                            ' rewritten from memory.
                            writer1 = New StreamWriter(m_DataLocation)
                            serializer2.Serialize(writer1, records)
                            If writer1 IsNot Nothing Then writer1.Close()
                            If writer1 IsNot Nothing Then writer1.Dispose()
                            If writer1 IsNot Nothing Then writer1 = Nothing
                            ' Exit Sub inside Try still runs Finally, which releases the lock.
                            Exit Sub
                        End If
                        ' Reached only when this landing page did not match. Remembers the matched
                        ' crawler's array so a new page entry can be appended after the loop. If
                        ' several records share the NameVersion, the last one is used.
                        changes_to_save = True
                        dataArray_new = dataArray
                        dataArray_new_size = dataArraySize
                        new_searchBot_index = c
                    Next i
                End If
            Next c
            '**************************************************************
            'IF THE LANDING PAGE IS NEW, THEN HANDLE ALL CHANGES.
            If changes_to_save Then
                'RESIZE USING THE ORIGINAL CALULATION.
                Array.Resize(dataArray_new, dataArray_new.Length + 1)
                'CREATE A NEW RECORD @ LAST ELEMENT OF THE ARRAY.
                dataArray_new(dataArray_new.Length - 1) = New SearchBot_Record_DataSearchbot_RecordBot_VisitData
                dataArray_new(dataArray_new.Length - 1).Landing_Page = m_LandingPage
                dataArray_new(dataArray_new.Length - 1).RawData = m_RawData
                dataArray_new(dataArray_new.Length - 1).Source_IPAddress = m_Source_IPAddress
                dataArray_new(dataArray_new.Length - 1).Visit_Date = CurrentDate
                dataArray_new(dataArray_new.Length - 1).Visit_Time = CurrentTime
                ' A new page starts at PageCount 1, while the crawler's TotalCount still rises by
                ' one. For example, pages with counts 3 and 2 and a TotalCount of 5 give a
                ' TotalCount of 6.
                dataArray_new(dataArray_new.Length - 1).PageCount = CStr(1)
                'INCREMENT TOTALCOUNT DATA
                searchBotList(new_searchBot_index).TotalCount = CStr(CDbl(searchBotList(new_searchBot_index).TotalCount) + 1)
                'ONLY AFTER A NEW BLANK RECORD HAS BEEN CREATED, THEN SET THE SearchBot Crawler_frequency
                searchBotList(new_searchBot_index).Frequency = "1st visit"
                searchBotList(new_searchBot_index).Bot_VisitData = dataArray_new
                dataArray_new_size = 0
                records.Searchbot_Record = searchBotList
                'SAVE ALL CHANGES. THEN EXIT SUB
                Dim serializer2 As New XmlSerializer(GetType(SearchBot_Record_Data))
                AddHandler serializer2.UnknownNode, AddressOf serializer_UnknownNode
                AddHandler serializer2.UnknownAttribute, AddressOf serializer_UnknownAttribute
                writer2 = New StreamWriter(m_DataLocation)
                serializer2.Serialize(writer2, records)
                If writer2 IsNot Nothing Then writer2.Close()
                If writer2 IsNot Nothing Then writer2.Dispose()
                If writer2 IsNot Nothing Then writer2 = Nothing
                Exit Sub
            Else
                If reader IsNot Nothing Then reader.Dispose()
                If reader IsNot Nothing Then reader = Nothing
                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure, such as a missing file, malformed XML or a non-numeric count, closes
            ' the streams and is written to the log. The calling request is never told.
            If reader IsNot Nothing Then reader.Close()
            If reader IsNot Nothing Then reader.Dispose()
            If reader IsNot Nothing Then reader = Nothing
            If writer1 IsNot Nothing Then writer1.Close()
            If writer1 IsNot Nothing Then writer1.Dispose()
            If writer1 IsNot Nothing Then writer1 = Nothing
            If writer2 IsNot Nothing Then writer2.Close()
            If writer2 IsNot Nothing Then writer2.Dispose()
            If writer2 IsNot Nothing Then writer2 = Nothing
            HKB_Capture_Crawler_Update_SearchBot_Record_Error(Me.m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString) 'WRITE TO ERROR LOG IF THERE IS AN EXCEPTION                            
        Finally
            ' The lock is released only if Monitor.Enter actually acquired it.
            If lock_taken Then Monitor.Exit(m_SyncRoot)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the gap since the last visit into a label. Days come from the date parts and hours
    ''' from the time-of-day parts. Over 41 and under 365 days gives Yearly, over 20 and under 40
    ''' gives Monthly, over 7 and under 20 gives Weekly, over 1 and under 3 gives Daily, and under 1
    ''' day with under 12 hours gives Hourly. Any other gap, such as 5 days, returns "Not
    ''' Available".
    ''' </summary>
    Private Function calculate_Crawler_Frequency(ByVal m_VisitDate As Date, ByVal m_VisitTime As Date, ByVal m_NewDate As Date, ByVal m_NewTime As Date) As String
        Dim crawlerFrequency As String = "Not Available"

        Dim tDate As New TimeSpan 'OBJECT TO CALCULATE THE TIME DELTA
        Dim tTime As New TimeSpan 'OBJECT TO CALCULATE THE TIME DELTA
        Dim delta_days As Double = 0 'INITIALIZE
        Dim delta_hours As Double = 0 'INITIALIZE
        Dim delta_mins As Double = 0 'INITIALIZE
        Dim v_Landing_Page As String = Nothing 'INITIALIZE

        Try
            tDate = m_NewDate.Subtract(m_VisitDate)
            ' This is a difference in time of day only. It is negative when the new clock time is
            ' earlier, for example 08:00 after 20:00 gives -12 hours.
            tTime = m_NewTime.Subtract(m_VisitTime)
            delta_days = tDate.TotalDays
            delta_hours = tTime.TotalHours
            delta_mins = tTime.TotalMinutes

            'YEARLY CRAWL
            If (delta_days > 41) And (delta_days < 365) Then
                crawlerFrequency = "Yearly"
                Return crawlerFrequency
            End If
            'MONTHLY CRAWL
            If (delta_days > 20) And (delta_days < 40) Then
                crawlerFrequency = "Monthly"
                Return crawlerFrequency
            End If
            'WEEKLY CRAWL
            If (delta_days > 7) And (delta_days < 20) Then
                crawlerFrequency = "Weekly"
                Return crawlerFrequency
            End If
            'DAILY CRAWL
            If (delta_days > 1) And (delta_days < 3) Then
                crawlerFrequency = "Daily"
                Return crawlerFrequency
            End If
            'HOURLY CRAWL
            If (delta_days < 1) And (delta_hours < 12) Then
                crawlerFrequency = "Hourly"
                Return crawlerFrequency
            End If
        Catch ex As Exception
            HKB_Capture_Crawler_Update_SearchBot_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString) 'WRITE TO ERROR LOG IF THERE IS AN EXCEPTION                            
        End Try
        Return crawlerFrequency
    End Function

    'PURPOSE: A FUNCTION TO EXAMINE IF THE INPUTTED FILE m_DataLocationPath IS LOCKED OR IN 'IN-USE'.
    'SETS A RETURN TO TRUE:IF FILE IS LOCKED OR FALSE:IF FILE IS UNLOCKED (OR IN-USE)
    Private Function isFileLocked(ByVal m_DataLocation) As Boolean
        Dim stream As FileStream = Nothing 'CREATE STREAM OBJECT
        Dim test_result As Boolean = True 'INITIALIZE RESULT TO TRUE - IS LOCKED
        Try
            ' Attempt to open the file 
            stream = File.Open(m_DataLocation, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Return False 'OBJECT IS NOT LOCKED AND IS USABLE
        Catch ex As IOException
            'An exception has been thrown because the file doesn't exist 
            ' or is locked 
            Return True 'OBJECT IS LOCKED & NOT USABLE
        Finally
            If stream IsNot Nothing Then stream.Close()
        End Try
    End Function

    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
        Dim node As System.Xml.XmlNodeType = e.NodeType
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

    'ERROR HANDLING PROCESS.
    Private Sub HKB_Capture_Crawler_Update_SearchBot_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim writer3 As StreamWriter = Nothing
        Try
            ' Log_Date and Log_Time are Date values, so the text written follows the current
            ' culture's date and time format rather than the pattern shown.
            Dim Log_Date As Date = DateTime.Now.ToString("yyyy-MM-dd")
            Dim Log_Time As Date = DateTime.Now.ToString("HH:mm:ss")

            writer3 = New StreamWriter(m_ErrorLog_Path, True)
            writer3.WriteLine(Log_Date & " - " & Log_Time & ": " & m_ErrorMessage & vbCrLf & "[" & m_StackTrace & "]")
            writer3.Flush()
            writer3.Close()
        Catch ex As Exception
        Finally
            If writer3 IsNot Nothing Then
                writer3.Close()
                writer3.Dispose()
                writer3 = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
