Imports System
Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Threading

Namespace HKB_Project
    ''' <summary>
    ''' Keeps one record per session in BrowserRecord.xml, each with a list of visits by landing
    ''' page. A repeat visit to the same page in the same session updates that visit. A new page
    ''' adds a visit to the session, and a new session adds a record with one visit.
    ''' </summary>
    Public Class HKB_Capture_Browser_Update_Browser_Journal_Proc

        ''' <summary>
        ''' Each field is filled by update_BrowserRecord_XML on a fresh instance and read by
        ''' update_BrowserRecord_XML_ThreadProc on the worker thread, so that thread never needs the
        ''' request's HttpContext.
        ''' </summary>
        Private m_DataLocation As String
        Private m_ErrorLog_Path As String
        Private m_LandingPage As String
        Private m_SourceIPAddress As String
        Private m_BrowserAgentName As String
        Private m_SessionID As String
        ''' <summary>
        ''' The lock is shared by every instance, so only one read-change-write pass over
        ''' BrowserRecord.xml runs at a time in this process, and a later pass reads what an earlier
        ''' one wrote.
        ''' </summary>
        Private Shared ReadOnly s_JournalLock As New Object

        Public Sub New()

        End Sub
        '--------------------------------------------------------------------------------------------
        Public Sub update_BrowserRecord_XML(ByVal p_Landing_Page As String)
            Dim l_Thread As Thread
            ' A separate instance per call gives each worker thread its own copy of the request
            ' values, so overlapping requests cannot overwrite each other's fields.
            Dim l_ThreadStarter As New HKB_Capture_Browser_Update_Browser_Journal_Proc
            ' Paths and request values are read here on the request thread, because the new thread
            ' will not have HttpContext.Current.
            l_ThreadStarter.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserRecord.xml")
            l_ThreadStarter.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/BrowserCapture_Class_Errors.txt")
            l_ThreadStarter.m_LandingPage = p_Landing_Page
            l_ThreadStarter.m_SourceIPAddress = HttpContext.Current.Request.UserHostAddress
            l_ThreadStarter.m_BrowserAgentName = HttpContext.Current.Request.ServerVariables("http_user_agent")
            ' Without session state, m_SessionID stays Nothing and is compared and stored that
            ' way.
            If HttpContext.Current.Session IsNot Nothing Then l_ThreadStarter.m_SessionID = HttpContext.Current.Session.SessionID
            ' The thread runs the new instance's method, so inside it Me refers to l_ThreadStarter
            ' and its filled fields.
            l_Thread = New Thread(AddressOf l_ThreadStarter.update_BrowserRecord_XML_ThreadProc)
            l_Thread.Name = "update_BrowserRecord"
            ' A foreground thread keeps the process alive until this update is written.
            l_Thread.IsBackground = False
            ' Start returns at once and the caller does not wait. Failures inside the thread go to
            ' the error log and never reach the caller.
            l_Thread.Start()
        End Sub
        '--------------------------------------------------------------------------------------------
        Private Sub update_BrowserRecord_XML_ThreadProc()
            ' Set only after Monitor.Enter returns, so the Finally block releases the lock only
            ' when this thread actually holds it.
            Dim l_MonitorThreadFlag As Boolean = False
            Dim l_Sr As StreamReader = Nothing
            Dim l_Sw_1 As StreamWriter = Nothing
            Dim l_Sw_2 As StreamWriter = Nothing
            Dim l_Sw_3 As StreamWriter = Nothing
            Try
                ' Blocks until any other update has finished its pass over the file.
                Monitor.Enter(s_JournalLock)
                l_MonitorThreadFlag = True
                ' Becomes True only when the current session is found and none of its visits has
                ' this page, which selects the append-visit branch below.
                Dim l_Value_node As Boolean = False
                Dim l_SearchArray As Browser_RecordBrowser_Record_Data()
                ' Assigning Nothing to a value type gives its default, so these Integers start at
                ' 0 and the Booleans at False.
                Dim l_SearchArraySize As Integer = Nothing
                Dim i As Integer = Nothing
                Dim j As Integer = Nothing
                Dim l_FoundSession_Index As Integer = Nothing
                Dim l_Browser_VisitData_Array As Browser_RecordBrowser_Record_DataBrowser_VisitData()
                Dim l_Browser_VisitData_ArraySize As Integer = Nothing
                Dim l_Session_ID As String = Nothing
                Dim l_Browser_Agent As String = Nothing
                Dim l_Landing_Page As String = Nothing
                Dim l_Source_IPAddress As String = Nothing
                Dim l_LandingPage_Flag As Boolean = Nothing
                Dim l_Browser_VisitData_ArrayNewItem As Browser_RecordBrowser_Record_DataBrowser_VisitData()
                Dim l_Browser_VisitData_ArrayNewItem_a As Integer = Nothing
                Dim l_Browser_VisitData_ArrayNewItemSize As Integer = Nothing
                Dim l_NewPage_Flag As Boolean = Nothing

                ' The date and time are taken once, so every field written by this call carries
                ' the same moment.
                Dim l_Visit_Date, l_Visit_Time, l_Session_Date, l_Session_Time As Date
                ' Formatting and parsing back leaves only the calendar date (time 00:00:00), and
                ' the next line keeps only the time of day to the second.
                l_Visit_Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                l_Visit_Time = CDate(Date.Now.ToString("HH:mm:ss"))

                Dim serializer As XmlSerializer = Nothing
                serializer = New XmlSerializer(GetType(Browser_Record))
                ' Both handlers only read the event arguments, so unknown elements and attributes
                ' in the file are skipped and reading goes on.
                AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
                ' If the file is missing or unreadable this throws, the Catch block logs it, and
                ' nothing is written.
                l_Sr = New StreamReader(m_DataLocation)
                ' The empty Browser_Record is replaced at once by the one read from the file.
                Dim l_BrowserRecord As Browser_Record = New Browser_Record
                l_BrowserRecord = CType(serializer.Deserialize(l_Sr), Browser_Record)
                ' Closed before any StreamWriter opens the same path.
                If l_Sr IsNot Nothing Then l_Sr.Close()
                l_SearchArray = l_BrowserRecord.Browser_Record_Data
                ' An empty or absent session list leaves the loop below with nothing to do, so
                ' l_LandingPage_Flag stays True and a first session record is added.
                If l_SearchArray Is Nothing Then l_SearchArray = New Browser_RecordBrowser_Record_Data() {}
                l_SearchArraySize = l_SearchArray.Length

                l_Session_ID = m_SessionID
                ' True means "add a new session record" unless a matching session is found.
                l_LandingPage_Flag = True
                Dim l_Record_Session_ID As String = Nothing
                l_Session_Date = Nothing
                l_Session_Time = Nothing
                l_Browser_Agent = Nothing
                l_Landing_Page = Nothing
                l_Source_IPAddress = Nothing
                Dim l_Session_TotalCount As Integer = Nothing
                Dim l_Visit_Date_1 As Date = Nothing
                Dim l_Visit_Time_1 As Date = Nothing
                Dim l_Visit_Counter As Integer = Nothing
                ' Looks for the current session. Only the first record whose ID matches is used.
                For i = 0 To l_SearchArraySize - 1
                    l_Record_Session_ID = l_SearchArray(i).Session_ID
                    ' A stored date or time that CDate cannot parse throws here, and the whole
                    ' update is logged and abandoned with the file unchanged.
                    l_Session_Date = CDate(l_SearchArray(i).Session_Date)
                    l_Session_Time = CDate(l_SearchArray(i).Session_Time)
                    l_Session_TotalCount = l_SearchArray(i).Session_TotalCount
                    l_Browser_VisitData_Array = l_SearchArray(i).Browser_VisitData
                    ' A record with no visit list throws at GetLength, which also sends the update
                    ' to the Catch block.
                    l_Browser_VisitData_ArraySize = l_Browser_VisitData_Array.GetLength(0)
                    ' Session IDs are compared ignoring case.
                    If String.Compare(l_Session_ID, l_Record_Session_ID, True) = 0 Then
                        l_LandingPage_Flag = False
                        ' Scans every visit of the matching session. A page match writes the file
                        ' and leaves the Sub from inside this loop.
                        For j = 0 To l_Browser_VisitData_ArraySize - 1
                            l_Browser_Agent = l_Browser_VisitData_Array(j).Browser_Agent
                            l_Landing_Page = l_Browser_VisitData_Array(j).Landing_Page
                            l_Source_IPAddress = l_Browser_VisitData_Array(j).Source_IPAddress
                            l_Visit_Date_1 = l_Browser_VisitData_Array(j).Visit_Date
                            l_Visit_Time_1 = l_Browser_VisitData_Array(j).Visit_Time
                            l_Visit_Counter = l_Browser_VisitData_Array(j).Visit_Counter
                            ' For a matching page, the visit counter and the session total each go
                            ' up by one, and the visit takes the current agent, address, date and
                            ' time. For example, Visit_Counter 2 and Session_TotalCount 7 become 3
                            ' and 8.
                            If 0 = String.Compare(l_Landing_Page, m_LandingPage, True) Then
                                l_LandingPage_Flag = False
                                l_Value_node = False
                                l_Visit_Counter = l_Visit_Counter + 1
                                l_Session_TotalCount = l_Session_TotalCount + 1
                                l_SearchArray(i).Session_TotalCount = l_Session_TotalCount
                                l_Browser_VisitData_Array(j).Browser_Agent = m_BrowserAgentName
                                l_Browser_VisitData_Array(j).Landing_Page = m_LandingPage
                                l_Browser_VisitData_Array(j).Source_IPAddress = m_SourceIPAddress
                                l_Browser_VisitData_Array(j).Visit_Date = l_Visit_Date
                                l_Browser_VisitData_Array(j).Visit_Time = l_Visit_Time
                                l_Browser_VisitData_Array(j).Visit_Counter = l_Visit_Counter
                                ' The root is given the changed session array before it is
                                ' written.
                                l_BrowserRecord.Browser_Record_Data = l_SearchArray
                                Dim serializer_Admin As XmlSerializer = Nothing
                                serializer_Admin = New XmlSerializer(GetType(Browser_Record))
                                ' This StreamWriter overload replaces the file, so the whole
                                ' document is rewritten with the updated record.
                                l_Sw_1 = New StreamWriter(m_DataLocation)
                                serializer_Admin.Serialize(l_Sw_1, l_BrowserRecord)
                                If l_Sw_1 IsNot Nothing Then l_Sw_1.Close()
                                If l_Sw_1 IsNot Nothing Then l_Sw_1.Dispose()
                                If l_Sw_1 IsNot Nothing Then l_Sw_1 = Nothing
                                l_BrowserRecord = Nothing
                                ' Exit Sub inside Try still runs Finally, so the lock is released
                                ' on every return path.
                                Exit Sub
                            Else
                                ' The stored total is reloaded here so that adding a new visit
                                ' later counts from the saved value.
                                l_Session_TotalCount = l_SearchArray(i).Session_TotalCount
                                ' l_FoundSession_Index remembers which session gets the new visit.
                                ' If a later visit in the same session matches the page, that
                                ' branch writes and exits instead.
                                l_LandingPage_Flag = False
                                l_Value_node = True
                                l_FoundSession_Index = i
                            End If
                        Next j
                        ' The session was found, so the search stops here. Because a page match
                        ' leaves the Sub, reaching this point means no visit in the session had
                        ' this page.
                        Exit For
                    Else
                        ' This session is not the current one, so a new session record is planned
                        ' unless a later record matches.
                        l_LandingPage_Flag = True
                        l_Value_node = False
                        ' The index set here is not used, because l_Value_node is False. Example:
                        ' with records A, B and C and the current session B, i = 0 sets these,
                        ' then i = 1 matches and overrides them.
                        l_FoundSession_Index = i
                    End If
                Next i
                ' The session exists but has no visit for this page, so a visit with counter 1 is
                ' appended to the session at l_FoundSession_Index.
                If l_Value_node = True Then
                    ' For example, if the current session is the second record, this is 1 and the
                    ' new visit goes into l_SearchArray(1).
                    l_Browser_VisitData_ArrayNewItem_a = l_FoundSession_Index
                    ' The holder array starts as Nothing, and Array.Resize on Nothing creates a
                    ' new array, so this gives a one-element array for the new visit.
                    Array.Resize(l_Browser_VisitData_ArrayNewItem, l_Browser_VisitData_ArrayNewItemSize + 1)
                    ' Now 1, so every index below is 0.
                    l_Browser_VisitData_ArrayNewItemSize = l_Browser_VisitData_ArrayNewItem.GetLength(0)
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1) = New Browser_RecordBrowser_Record_DataBrowser_VisitData
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Browser_Agent = m_BrowserAgentName
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Landing_Page = m_LandingPage
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Source_IPAddress = m_SourceIPAddress
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Visit_Date = l_Visit_Date
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Visit_Time = l_Visit_Time
                    l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1).Visit_Counter = 1
                    ' Grows the session's visit array by one. For example, 3 visits become 4, and
                    ' the new visit goes at index 3.
                    Array.Resize(l_SearchArray(l_Browser_VisitData_ArrayNewItem_a).Browser_VisitData, l_SearchArray(l_Browser_VisitData_ArrayNewItem_a).Browser_VisitData.GetLength(0) + 1)
                    ' The last slot, just created by the resize, receives the new visit built
                    ' above.
                    l_SearchArray(l_Browser_VisitData_ArrayNewItem_a).Browser_VisitData(l_SearchArray(l_Browser_VisitData_ArrayNewItem_a).Browser_VisitData.GetLength(0) - 1) = l_Browser_VisitData_ArrayNewItem(l_Browser_VisitData_ArrayNewItemSize - 1)
                    ' Adds one to the total reloaded from the record, so 7 becomes 8.
                    l_Session_TotalCount = l_Session_TotalCount + 1
                    ' Written back so the saved total matches the new visit count.
                    l_SearchArray(l_Browser_VisitData_ArrayNewItem_a).Session_TotalCount = l_Session_TotalCount
                    l_BrowserRecord.Browser_Record_Data = l_SearchArray
                    Dim serializer_Admin As XmlSerializer = Nothing
                    serializer_Admin = New XmlSerializer(GetType(Browser_Record))
                    l_Sw_2 = New StreamWriter(m_DataLocation)
                    serializer_Admin.Serialize(l_Sw_2, l_BrowserRecord)
                    If l_Sw_2 IsNot Nothing Then l_Sw_2.Close()
                    If l_Sw_2 IsNot Nothing Then l_Sw_2.Dispose()
                    If l_Sw_2 IsNot Nothing Then l_Sw_2 = Nothing
                    l_BrowserRecord = Nothing
                    Exit Sub
                ElseIf l_LandingPage_Flag = True Then
                    ' Grows the session list by one. With 0 records it becomes 1 and the new
                    ' record goes at index 0; with 4 it becomes 5 and goes at index 4.
                    Array.Resize(l_SearchArray, l_SearchArray.GetLength(0) + 1)
                    l_SearchArraySize = l_SearchArray.GetLength(0)

                    l_SearchArray(l_SearchArraySize - 1) = New Browser_RecordBrowser_Record_Data

                    ' Stored exactly as captured, so a request without session state saves an
                    ' empty ID.
                    l_SearchArray(l_SearchArraySize - 1).Session_ID = m_SessionID
                    ' Session date and time are stored as strings through CStr and read back with
                    ' CDate, so both ends use the current culture's format.
                    l_SearchArray(l_SearchArraySize - 1).Session_Date = CStr(l_Visit_Date)
                    l_SearchArray(l_SearchArraySize - 1).Session_Time = CStr(l_Visit_Time)
                    ' A new session starts with a total of 1 and one visit whose counter is 1.
                    l_SearchArray(l_SearchArraySize - 1).Session_TotalCount = CInt(1)
                    Dim l_Browser_VisitData_1 As New Browser_RecordBrowser_Record_DataBrowser_VisitData
                    l_Browser_VisitData_1.Browser_Agent = m_BrowserAgentName
                    l_Browser_VisitData_1.Landing_Page = m_LandingPage
                    l_Browser_VisitData_1.Source_IPAddress = m_SourceIPAddress
                    l_Browser_VisitData_1.Visit_Date = l_Visit_Date
                    l_Browser_VisitData_1.Visit_Time = l_Visit_Time
                    l_Browser_VisitData_1.Visit_Counter = CInt(1)
                    ' The new session's visit list holds just this one visit.
                    Dim l_Browser_VisitData_NewItem_1 As Browser_RecordBrowser_Record_DataBrowser_VisitData() = {l_Browser_VisitData_1}
                    l_SearchArray(l_SearchArraySize - 1).Browser_VisitData = l_Browser_VisitData_NewItem_1
                    l_BrowserRecord.Browser_Record_Data = l_SearchArray
                    Dim serializer_Admin As XmlSerializer = Nothing
                    serializer_Admin = New XmlSerializer(GetType(Browser_Record))
                    l_Sw_3 = New StreamWriter(m_DataLocation)
                    serializer_Admin.Serialize(l_Sw_3, l_BrowserRecord)
                    If l_Sw_3 IsNot Nothing Then l_Sw_3.Close()
                    If l_Sw_3 IsNot Nothing Then l_Sw_3.Dispose()
                    If l_Sw_3 IsNot Nothing Then l_Sw_3 = Nothing
                    l_BrowserRecord = Nothing
                    Exit Sub
                Else
                    ' Reached only when a record with the current session ID has an empty visit
                    ' list: no visit sets l_Value_node and l_LandingPage_Flag is already False, so
                    ' nothing is written. The reader was already closed after deserializing.
                    If l_Sr IsNot Nothing Then l_Sr.Dispose()
                    If l_Sr IsNot Nothing Then l_Sr = Nothing
                    Exit Sub
                End If
            Catch ex As Exception
                ' Whichever stream was open when the error happened is closed here, so a later
                ' update can open the file.
                If l_Sr IsNot Nothing Then l_Sr.Close()
                If l_Sr IsNot Nothing Then l_Sr.Dispose()
                If l_Sr IsNot Nothing Then l_Sr = Nothing
                If l_Sw_1 IsNot Nothing Then l_Sw_1.Close()
                If l_Sw_1 IsNot Nothing Then l_Sw_1.Dispose()
                If l_Sw_1 IsNot Nothing Then l_Sw_1 = Nothing
                If l_Sw_2 IsNot Nothing Then l_Sw_2.Close()
                If l_Sw_2 IsNot Nothing Then l_Sw_2.Dispose()
                If l_Sw_2 IsNot Nothing Then l_Sw_2 = Nothing
                If l_Sw_3 IsNot Nothing Then l_Sw_3.Close()
                If l_Sw_3 IsNot Nothing Then l_Sw_3.Dispose()
                If l_Sw_3 IsNot Nothing Then l_Sw_3 = Nothing
                ' The exception is logged and not rethrown, so the thread ends quietly. Finally
                ' runs after this call, so the lock is still held while the log is written.
                Call HKB_Capture_Browser_Update_Browser_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
            Finally
                If l_MonitorThreadFlag = True Then
                    ' Lets the next waiting update read the file.
                    Monitor.Exit(s_JournalLock)
                End If
            End Try
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Protected Sub serializer_UnknownNode _
                    (ByVal sender As Object, ByVal e As XmlNodeEventArgs)
            ' Reads the node type only, and nothing is done with it.
            Dim l_NodeType As XmlNodeType = e.NodeType
        End Sub
        Protected Sub serializer_UnknownAttribute _
            (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            ' Reads the attribute only, and nothing is done with it.
            Dim l_AttributeType As XmlAttribute = e.Attr
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Private Sub HKB_Capture_Browser_Update_Browser_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
            Dim l_Sw As System.IO.StreamWriter = Nothing
            Dim l_Ct_Date As Date
            Dim l_Ct_Time As Date
            Try
                ' Same date and time split as in the journal update, used to stamp the log entry.
                l_Ct_Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                l_Ct_Time = CDate(Date.Now.ToString("HH:mm:ss"))
                ' The True argument appends, so earlier entries are kept and the file is created
                ' if it does not exist.
                l_Sw = New System.IO.StreamWriter(m_ErrorLog_Path, True)
                ' Each entry is one line "date - time: message", followed by the stack trace in
                ' square brackets on the next line.
                l_Sw.WriteLine(l_Ct_Date & " - " & l_Ct_Time & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
                l_Sw.Flush()
                l_Sw.Close()
            Catch ex As Exception

            Finally
                ' Closes the writer again if an exception came before Close above, so the log file
                ' is not left open.
                If l_Sw IsNot Nothing Then
                    l_Sw.Close()
                    l_Sw.Dispose()
                    l_Sw = Nothing
                End If
            End Try
        End Sub
        '-------------------------------------------------------------------------------------------------------------
    End Class
End Namespace
