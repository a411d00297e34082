' Records search-engine landings for a web application by updating three XML files on background
' threads. Each of the three classes has a public entry method that runs on the request thread,
' copies its inputs (and, in two classes, server-mapped file paths) into a fresh instance, and
' starts a background thread on that instance's thread procedure, so the caller returns without
' waiting for file I/O. Each thread procedure takes its class's shared lock, deserializes the
' whole file with XmlSerializer, changes or appends one entry in memory, and rewrites the entire
' file. Any exception is caught inside the thread and appended, with its stack trace, to a text
' log, and the log writer swallows its own failures. Each class has its own lock object, so
' updates to a file are serialized only among threads of that one class within this process.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.HttpServerUtility

Namespace HKB_Project
''' <summary>
''' Keeps per-landing-page keyword tallies in LandingKeyword.xml: each landing record holds an array
''' of keyword records, each with a hit count, the last search engine, the raw data and the date
''' last landed.
''' </summary>
Public Class HKB_Capture_Update_Keyword_Record_Proc
    ''' <summary>
    ''' Shared by every instance of this class, so all background threads started from any instance
    ''' take turns on the read-modify-write of the keyword file. Without it, two threads could read
    ''' the same old contents and the later write would drop the earlier update.
    ''' </summary>
    Private Shared ReadOnly s_FileLock As New Object
    Private m_KeywordRecord_Path As String
    Private m_ErrorLog_Path As String
    Private m_SearchEngine As String
    Private m_Keyword_String As String
    Private m_LandingPage As String
    Private m_RawData As String
    ''' <summary>
    ''' Entry point, called on a request thread. It never uses its own fields: it fills a new
    ''' instance, and only that instance's fields are read by the thread procedure, so concurrent
    ''' calls do not share per-call state.
    ''' </summary>
    Sub update_Keyword_Record_XML(ByVal p_SearchEngine As String, ByVal p_Keyword_String As String, ByVal p_LandingPage As String, ByVal p_RawData As String)
        Dim oHKB_Capture_Update_Keyword_Record_Proc As New HKB_Capture_Update_Keyword_Record_Proc
        ' Paths are resolved here rather than in the thread because HttpContext.Current belongs to
        ' the request thread. The background thread has no request context, so MapPath could not
        ' be called there.
        oHKB_Capture_Update_Keyword_Record_Proc.m_KeywordRecord_Path = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")
        oHKB_Capture_Update_Keyword_Record_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/hkb_Capture_Class.txt")
        oHKB_Capture_Update_Keyword_Record_Proc.m_SearchEngine = p_SearchEngine
        ' The keyword arrives URL-encoded and is decoded once, so the stored text and the
        ' case-insensitive comparisons later on work on the readable form; for example "red+shoes"
        ' becomes "red shoes".
        oHKB_Capture_Update_Keyword_Record_Proc.m_Keyword_String = HttpUtility.UrlDecode(p_Keyword_String)
        oHKB_Capture_Update_Keyword_Record_Proc.m_LandingPage = p_LandingPage
        oHKB_Capture_Update_Keyword_Record_Proc.m_RawData = p_RawData
        ' The thread is bound to the new instance's procedure, so that instance stays reachable
        ' for as long as the thread runs.
        Dim t1 As New System.Threading.Thread(AddressOf oHKB_Capture_Update_Keyword_Record_Proc.update_Keyword_Record_ThreadProc)
        t1.Name = "update_KeywordRecord_XML"
        ' A background thread does not keep the process alive, so an update still in progress when
        ' the process shuts down can be abandoned.
        t1.IsBackground = True
        t1.Start()
    End Sub
    ''' <summary>
    ''' Runs on the background thread. It deserializes the file and then takes exactly one of three
    ''' paths: add a new landing record with a first keyword, increment an existing keyword under a
    ''' matched page, or append a new keyword to a matched page. The first two paths write the file
    ''' and leave through Exit Sub, and the Finally block still releases the lock when they do.
    ''' </summary>
    Private Sub update_Keyword_Record_ThreadProc()
        Dim oStreamReader As StreamReader = Nothing
        Dim oStreamWriter_0, oStreamWriter_1, oStreamWriter_2 As StreamWriter
        oStreamWriter_0 = Nothing
        oStreamWriter_1 = Nothing
        oStreamWriter_2 = Nothing
        Dim obj_Lock As Boolean = False
        Try
            ' This overload sets obj_Lock to True only once the lock is actually held, so the
            ' Finally block releases it only if it was acquired, even when Enter itself is
            ' interrupted.
            Monitor.Enter(s_FileLock, obj_Lock)
            Dim x_Int As Integer = 0
            Dim x_Create_Landing_Record As Boolean = True
            Dim x_Found_Record As Boolean = False
            Dim x_Create_Keyword_Record As Boolean = False
            Dim oXmlSerializer_Read As XmlSerializer = Nothing
            oXmlSerializer_Read = New XmlSerializer(GetType(Landing_Keyword_Data))
            ' The handlers are attached before Deserialize, so elements or attributes in the file
            ' that the classes do not map are passed to them instead of failing the read.
            AddHandler oXmlSerializer_Read.UnknownNode, AddressOf Me.serializer_UnknownNode
            AddHandler oXmlSerializer_Read.UnknownAttribute, AddressOf Me.serializer_UnknownAttribute
            oStreamReader = New StreamReader(m_KeywordRecord_Path)
            Dim landing_keyword_data_Obj As New Landing_Keyword_Data
            landing_keyword_data_Obj = oXmlSerializer_Read.Deserialize(oStreamReader)
            ' The reader must be closed before a StreamWriter opens the same path. The open reader
            ' still holds the file, so the later writer would fail with an IOException.
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
            End If
            Dim x_LandingRecords() As Landing_Keyword_DataLanding_Record = Nothing
            x_LandingRecords = landing_keyword_data_Obj.Landing_Record
            ' A file with no landing elements deserializes to Nothing rather than to an empty
            ' array, so Nothing is treated as length 0 here.
            Dim x_LandingRecords_Length As Int32 = If(x_LandingRecords Is Nothing, 0, x_LandingRecords.Length)
            Dim x_LandingPage As String = Nothing
            Dim x_SearchEngine As String = Nothing
            Dim x_Date As Date = Nothing
            Dim x_Keyword As String = Nothing
            Dim x_RawData As String = Nothing
            Dim x_Count As Integer = Nothing
            Dim x_Landing_Record_Int As Integer = 0
            ' Page names match case-insensitively, and only the first matching record is used.
            ' With no landing records the loop never runs, the create flag keeps its initial True,
            ' and a new landing record is added.
            For x_Landing_Record_Int = 0 To x_LandingRecords_Length - 1
                x_LandingPage = x_LandingRecords(x_Landing_Record_Int).LandingPage
                x_SearchEngine = x_LandingRecords(x_Landing_Record_Int).SearchEngine
                x_Date = x_LandingRecords(x_Landing_Record_Int).FirstLanding
                If String.Compare(m_LandingPage, x_LandingPage, True) = 0 Then
                    x_Create_Landing_Record = False
                    x_Found_Record = True
                    x_Int = x_Landing_Record_Int
                    Exit For
                Else
                    x_Create_Landing_Record = True
                    x_Found_Record = False
                End If
            Next
            ' Still True here either when the file had no landing records or when no page matched.
            ' In both cases the new record becomes element x_LandingRecords_Length, one past the
            ' old last index.
            If x_Create_Landing_Record Then
                ' Array.Resize on Nothing allocates a new array of the requested size, so the
                ' empty-file case yields a one-element array. With three existing records it grows
                ' to four, and index 3 is filled below.
                Array.Resize(x_LandingRecords, x_LandingRecords_Length + 1)
                x_LandingRecords(x_LandingRecords_Length) = New Landing_Keyword_DataLanding_Record
                x_LandingRecords(x_LandingRecords_Length).LandingPage = m_LandingPage
                x_LandingRecords(x_LandingRecords_Length).SearchEngine = m_SearchEngine
                ' Dates are stored as "yyyy-MM-dd" text from the server's local clock, and so are
                ' DateLanded and the dates set later in this procedure.
                x_LandingRecords(x_LandingRecords_Length).FirstLanding = System.DateTime.Now.ToString("yyyy-MM-dd")
                x_LandingRecords(x_LandingRecords_Length).RawData = m_RawData
                Dim oLanding_Keyword_DataLanding_RecordKeyword_Record As New Landing_Keyword_DataLanding_RecordKeyword_Record
                oLanding_Keyword_DataLanding_RecordKeyword_Record.SearchEngine = m_SearchEngine
                oLanding_Keyword_DataLanding_RecordKeyword_Record.RawData = m_RawData
                oLanding_Keyword_DataLanding_RecordKeyword_Record.Keyword = m_Keyword_String
                oLanding_Keyword_DataLanding_RecordKeyword_Record.DateLanded = System.DateTime.Now.ToString("yyyy-MM-dd")
                oLanding_Keyword_DataLanding_RecordKeyword_Record.Count = 1
                ' A new landing page starts with a single keyword record whose count is 1, so a
                ' later hit on the same keyword finds it and increments it to 2.
                Dim Landing_Keyword_DataLanding_Record_Array(0) As Landing_Keyword_DataLanding_RecordKeyword_Record
                Landing_Keyword_DataLanding_Record_Array(0) = oLanding_Keyword_DataLanding_RecordKeyword_Record
                Dim Landing_Keyword_DataLanding_Record() As Landing_Keyword_DataLanding_RecordKeyword_Record = Landing_Keyword_DataLanding_Record_Array
                x_LandingRecords(x_LandingRecords_Length).Keyword_Record = Landing_Keyword_DataLanding_Record
                landing_keyword_data_Obj.Landing_Record = x_LandingRecords
                Dim oXmlSerializer_Write As XmlSerializer = Nothing
                oXmlSerializer_Write = New XmlSerializer(GetType(Landing_Keyword_Data))
                ' This StreamWriter overload truncates the existing file, so the whole document is
                ' rewritten from the in-memory object graph on every update.
                oStreamWriter_0 = New StreamWriter(m_KeywordRecord_Path)
                oXmlSerializer_Write.Serialize(oStreamWriter_0, landing_keyword_data_Obj)
                ' Closing the writer flushes the buffered XML to disk. Leaving before the close
                ' could leave the file truncated or only partly written.
                If oStreamWriter_0 IsNot Nothing Then
                    oStreamWriter_0.Close()
                    If oStreamWriter_0 IsNot Nothing Then
                        oStreamWriter_0.Dispose()
                        If oStreamWriter_0 IsNot Nothing Then
                            oStreamWriter_0 = Nothing
                        End If
                    End If
                End If
                ' Exit Sub inside the Try still runs the Finally block, which releases the file
                ' lock.
                Exit Sub
            End If
            ' After the page search, x_Int holds the index of the matched landing record. Both the
            ' keyword increment below and the keyword append after it act on that record.
            If x_Found_Record Then
                Dim x_Keyword_Record() As Landing_Keyword_DataLanding_RecordKeyword_Record = Nothing
                x_Keyword_Record = x_LandingRecords(x_Int).Keyword_Record
                Dim x_Keyword_Record_Length As Int32 = x_Keyword_Record.Length
                Dim x_Keyword_Record_Int_0 As Integer
                For x_Keyword_Record_Int_0 = 0 To x_Keyword_Record_Length - 1
                    x_Keyword = x_Keyword_Record(x_Keyword_Record_Int_0).Keyword
                    x_Count = x_Keyword_Record(x_Keyword_Record_Int_0).Count
                    x_SearchEngine = x_Keyword_Record(x_Keyword_Record_Int_0).SearchEngine
                    x_RawData = x_Keyword_Record(x_Keyword_Record_Int_0).RawData
                    ' Keywords match case-insensitively, and only the first match is updated. The
                    ' count goes up by one, while the search engine, raw data and date are
                    ' overwritten with the current landing's values.
                    If String.Compare(m_Keyword_String, x_Keyword, True) = 0 Then
                        x_Create_Landing_Record = False
                        x_Count = x_Count + 1
                        x_Keyword_Record(x_Keyword_Record_Int_0).Count = x_Count
                        x_Keyword_Record(x_Keyword_Record_Int_0).SearchEngine = m_SearchEngine
                        x_Keyword_Record(x_Keyword_Record_Int_0).RawData = m_RawData
                        x_Keyword_Record(x_Keyword_Record_Int_0).DateLanded = System.DateTime.Now.ToString("yyyy-MM-dd")
                        ' The array is the same one stored in the record, so the element was
                        ' already changed in place. This assignment and the next one only restore
                        ' the same references before serializing.
                        x_LandingRecords(x_Int).Keyword_Record = x_Keyword_Record
                        landing_keyword_data_Obj.Landing_Record = x_LandingRecords
                        Dim oXmlSerializer_Write As XmlSerializer = Nothing
                        oXmlSerializer_Write = New XmlSerializer(GetType(Landing_Keyword_Data))
                        oStreamWriter_1 = New StreamWriter(m_KeywordRecord_Path)
                        oXmlSerializer_Write.Serialize(oStreamWriter_1, landing_keyword_data_Obj)
                        If oStreamWriter_1 IsNot Nothing Then
                            oStreamWriter_1.Close()
                            If oStreamWriter_1 IsNot Nothing Then
                                oStreamWriter_1.Dispose()
                                If oStreamWriter_1 IsNot Nothing Then
                                    oStreamWriter_1 = Nothing
                                End If
                            End If
                        End If
                        Exit Sub
                    Else
                        ' x_Create_Landing_Record is reused from this point to mean "append a new
                        ' keyword". It ends True only if the last keyword compared did not match,
                        ' and a match leaves the procedure before the flag is read again.
                        x_Create_Landing_Record = True
                    End If
                Next
            End If
            ' Reached only when a landing record matched but none of its keywords did. The new
            ' keyword goes onto the end of that record's keyword array at x_Int.
            If x_Create_Landing_Record Then
                Dim x_Keyword_Record() As Landing_Keyword_DataLanding_RecordKeyword_Record = Nothing
                x_Keyword_Record = x_LandingRecords(x_Int).Keyword_Record
                Dim x_Keyword_Record_Int As Integer = x_Landing_Record_Int
                ' Growing by one and writing at Length - 1 appends after the existing keywords.
                ' With two keywords the array becomes three long, and index 2 receives the new
                ' keyword with count 1.
                Array.Resize(x_Keyword_Record, x_Keyword_Record.Length + 1)
                x_Keyword_Record(x_Keyword_Record.Length - 1) = New Landing_Keyword_DataLanding_RecordKeyword_Record
                x_Keyword_Record(x_Keyword_Record.Length - 1).Keyword = m_Keyword_String
                x_Keyword_Record(x_Keyword_Record.Length - 1).Count = 1
                x_Keyword_Record(x_Keyword_Record.Length - 1).SearchEngine = m_SearchEngine
                x_Keyword_Record(x_Keyword_Record.Length - 1).RawData = m_RawData
                x_Keyword_Record(x_Keyword_Record.Length - 1).DateLanded = System.DateTime.Now.ToString("yyyy-MM-dd")
                x_LandingRecords(x_Int).Keyword_Record = x_Keyword_Record
                landing_keyword_data_Obj.Landing_Record = x_LandingRecords
                Dim oXmlSerializer_Write As XmlSerializer = Nothing
                oXmlSerializer_Write = New XmlSerializer(GetType(Landing_Keyword_Data))
                oStreamWriter_2 = New StreamWriter(m_KeywordRecord_Path)
                oXmlSerializer_Write.Serialize(oStreamWriter_2, landing_keyword_data_Obj)
                If oStreamWriter_2 IsNot Nothing Then
                    oStreamWriter_2.Close()
                    If oStreamWriter_2 IsNot Nothing Then
                        oStreamWriter_2.Dispose()
                        If oStreamWriter_2 IsNot Nothing Then
                            oStreamWriter_2 = Nothing
                        End If
                    End If
                End If
            End If
            ' On this path the reader was already closed after deserializing. Disposing it again
            ' is harmless and only clears the reference.
            If oStreamReader IsNot Nothing Then
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ' Whichever stream was open when the exception occurred is closed here so the file
            ' handle is released before the error is logged. Variables that were never assigned
            ' are still Nothing and are skipped.
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
            If oStreamWriter_0 IsNot Nothing Then
                oStreamWriter_0.Close()
                If oStreamWriter_0 IsNot Nothing Then
                    oStreamWriter_0.Dispose()
                    If oStreamWriter_0 IsNot Nothing Then
                        oStreamWriter_0 = Nothing
                    End If
                End If
            End If
            If oStreamWriter_1 IsNot Nothing Then
                oStreamWriter_1.Close()
                If oStreamWriter_1 IsNot Nothing Then
                    oStreamWriter_1.Dispose()
                    If oStreamWriter_1 IsNot Nothing Then
                        oStreamWriter_1 = Nothing
                    End If
                End If
            End If
            If oStreamWriter_2 IsNot Nothing Then
                oStreamWriter_2.Close()
                If oStreamWriter_2 IsNot Nothing Then
                    oStreamWriter_2.Dispose()
                    If oStreamWriter_2 IsNot Nothing Then
                        oStreamWriter_2 = Nothing
                    End If
                End If
            End If
            ' The exception is recorded and not rethrown. An unhandled exception on this
            ' background thread would otherwise end the whole process.
            HKB_Capture_Update_Keyword_Record_Error(m_ErrorLog_Path, ex.Message.ToString(), ex.StackTrace.ToString())
        Finally
            If obj_Lock Then
                Monitor.Exit(s_FileLock)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Called by the serializer for unmapped XML nodes. It reads the node type and does nothing
    ''' else, so unknown content is skipped and Deserialize carries on.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nt As XmlNodeType = e.NodeType
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
    ''' <summary>
    ''' Appends one entry to the error log: a timestamp line followed by the stack trace in square
    ''' brackets. It is called only from the thread procedure's Catch block, while the file lock is
    ''' still held.
    ''' </summary>
    Private Sub HKB_Capture_Update_Keyword_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim oStreamWriter As StreamWriter = Nothing
        Try
            Dim x_TimeStamp_Date As Date = Nothing
            Dim x_TimeStamp_Time As Date = Nothing
            ' The formatted strings are converted back into Date variables, and the & below turns
            ' them into text again. The logged timestamp therefore follows VB's Date-to-String
            ' conversion under the current culture, not these format strings.
            x_TimeStamp_Date = System.DateTime.Now.ToString("yyyy-MM-dd")
            x_TimeStamp_Time = System.DateTime.Now.ToString("HH:mm:ss")
            ' The True argument opens the log in append mode, creating the file if it does not
            ' exist, so earlier entries are kept.
            oStreamWriter = New StreamWriter(m_ErrorLog_Path, True)
            oStreamWriter.WriteLine(x_TimeStamp_Date & " - " & x_TimeStamp_Time & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
            oStreamWriter.Flush()
            oStreamWriter.Close()
        Catch ex As Exception
        Finally
            ' The empty Catch above means a failure to write the log is dropped silently, and this
            ' block still releases the file handle.
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                oStreamWriter.Dispose()
                oStreamWriter = Nothing
            End If
        End Try
    End Sub
End Class

''' <summary>
''' Keeps a per-search-engine landing counter in an XML file whose path the caller supplies.
''' </summary>
Public Class HKB_Capture_Update_LandingCount_Proc
    Private Shared ReadOnly s_FileLock As New Object
    Private m_LandingCount_Path As String
    Private m_ErrorLog_Path As String
    Private m_CompanyName As String
    ''' <summary>
    ''' Unlike the other two entry points, this one takes both file paths from the caller and does
    ''' not touch HttpContext, so it does not depend on request context. The same
    ''' copy-to-new-instance pattern keeps each call's values separate from other calls.
    ''' </summary>
    Sub update_SearchEngine_Landing_Count(ByVal p_LandingCount_Path As String, ByVal p_ErrorLog_Path As String, ByVal p_CompanyName As String)
        Dim oHKB_Capture_Update_LandingCount_Proc As New HKB_Capture_Update_LandingCount_Proc
        oHKB_Capture_Update_LandingCount_Proc.m_LandingCount_Path = p_LandingCount_Path
        oHKB_Capture_Update_LandingCount_Proc.m_ErrorLog_Path = p_ErrorLog_Path
        oHKB_Capture_Update_LandingCount_Proc.m_CompanyName = p_CompanyName
        ' The file update runs asynchronously, so the caller cannot tell when the count has been
        ' written or whether the update failed. Failures appear only in the error log.
        Dim t1 As New System.Threading.Thread(AddressOf oHKB_Capture_Update_LandingCount_Proc.update_SearchEngine_Landing_Count_ThreadProc)
        t1.Name = "update_LandingCount_XML"
        t1.IsBackground = True
        t1.Start()
    End Sub

    ''' <summary>
    ''' Reads the whole counter file, adds one to every engine entry whose Name matches the company
    ''' name, and writes the whole file back. If no entry matches, the file is rewritten with
    ''' unchanged counts.
    ''' </summary>
    Private Sub update_SearchEngine_Landing_Count_ThreadProc()
        Dim oStreamReader As StreamReader = Nothing
        Dim oStreamWriter As StreamWriter = Nothing
        Dim obj_Lock As Boolean = False
        Try
            ' Entry is guarded by the class's shared lock so concurrent increments are applied one
            ' after another. Without it, two threads reading a count of 5 would both write 6.
            Monitor.Enter(s_FileLock, obj_Lock)
            Dim oXmlSerializer_Read As XmlSerializer = Nothing
            oXmlSerializer_Read = New XmlSerializer(GetType(SearchCountData))
            AddHandler oXmlSerializer_Read.UnknownNode, AddressOf Me.serializer_UnknownNode
            AddHandler oXmlSerializer_Read.UnknownAttribute, AddressOf Me.serializer_UnknownAttribute
            oStreamReader = New StreamReader(m_LandingCount_Path)
            Dim oSearchCountData As New SearchCountData
            oSearchCountData = oXmlSerializer_Read.Deserialize(oStreamReader)
            ' Closed before the writer below reopens the same path for overwriting.
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
            End If
            Dim oSearchCountDataSearchEngine() As SearchCountDataSearchEngine = Nothing
            oSearchCountDataSearchEngine = oSearchCountData.SearchEngine
            Dim oSearchCountDataSearchEngine_Length As Int32 = oSearchCountDataSearchEngine.Length
            Dim oSearchCountDataSearchEngine_Int As Integer
            ' There is no Exit For, so every entry that matches is incremented. Two entries named
            ' "Google" and "google" would both go up by one for a single landing.
            For oSearchCountDataSearchEngine_Int = 0 To oSearchCountDataSearchEngine_Length - 1
                ' The name comparison ignores case, so a company name of "BING" matches an entry
                ' named "Bing".
                If String.Compare(m_CompanyName, oSearchCountDataSearchEngine(oSearchCountDataSearchEngine_Int).Name, True) = 0 Then
                    oSearchCountDataSearchEngine(oSearchCountDataSearchEngine_Int).Count = oSearchCountDataSearchEngine(oSearchCountDataSearchEngine_Int).Count + 1
                End If
            Next
            ' The elements were changed in place, so this reassigns the same array before the
            ' document is serialized.
            oSearchCountData.SearchEngine = oSearchCountDataSearchEngine
            Dim oXmlSerializer_Write As XmlSerializer = Nothing
            oXmlSerializer_Write = New XmlSerializer(GetType(SearchCountData))
            ' Opening the writer truncates the file, and the serialized document replaces it
            ' entirely.
            oStreamWriter = New StreamWriter(m_LandingCount_Path)
            oXmlSerializer_Write.Serialize(oStreamWriter, oSearchCountData)
            If oStreamReader IsNot Nothing Then
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
            ' Closing the writer flushes the serialized XML to disk before the lock is released in
            ' Finally.
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                If oStreamWriter IsNot Nothing Then
                    oStreamWriter.Dispose()
                    If oStreamWriter IsNot Nothing Then
                        oStreamWriter = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                If oStreamWriter IsNot Nothing Then
                    oStreamWriter.Dispose()
                    If oStreamWriter IsNot Nothing Then
                        oStreamWriter = Nothing
                    End If
                End If
            End If
            ' Logged and not rethrown, so an unreadable or missing counter file never escapes this
            ' background thread.
            HKB_Capture_Update_LandingCount_Error(m_ErrorLog_Path, ex.Message.ToString(), ex.StackTrace.ToString())
        Finally
            ' The lock is released only if Enter reported it was taken.
            If obj_Lock Then
                Monitor.Exit(s_FileLock)
            End If
        End Try
    End Sub
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nt As XmlNodeType = e.NodeType
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
    ''' <summary>
    ''' Appends a timestamped message and a bracketed stack trace to the caller-supplied log path. A
    ''' failure to write the log itself is silently ignored.
    ''' </summary>
    Private Sub HKB_Capture_Update_LandingCount_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim oStreamWriter As StreamWriter = Nothing
        Try
            Dim x_TimeStamp_Date As Date = Nothing
            Dim x_TimeStamp_Time As Date = Nothing
            x_TimeStamp_Date = System.DateTime.Now.ToString("yyyy-MM-dd")
            x_TimeStamp_Time = System.DateTime.Now.ToString("HH:mm:ss")
            oStreamWriter = New StreamWriter(m_ErrorLog_Path, True)
            oStreamWriter.WriteLine(x_TimeStamp_Date & " - " & x_TimeStamp_Time & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
            oStreamWriter.Flush()
            oStreamWriter.Close()
        Catch ex As Exception
        Finally
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                oStreamWriter.Dispose()
                oStreamWriter = Nothing
            End If
        End Try
    End Sub
End Class

''' <summary>
''' Keeps one record per landing page in LandingRecord.xml, holding a running list of keywords, a
''' hit count, the last search engine, the last date and time, and the search index from the page's
''' first landing.
''' </summary>
Public Class HKB_Capture_Update_LandingRecord_Proc
    Private Shared ReadOnly s_FileLock As New Object
    Private m_LandingRecord_Path As String
    Private m_ErrorLog_Path As String
    Private m_SearchEngine As String
    Private m_KeywordString As String
    Private m_LandingPage As String
    Private m_SearchIndex As String
    ''' <summary>
    ''' The search index arrives as Int32 and is stored in a String field, so it is converted to
    ''' text here and converted back when it is assigned to a new record.
    ''' </summary>
    Sub update_LandingRecord_XML(ByVal p_SearchEngine As String, ByVal p_KeywordString As String, ByVal p_LandingPage As String, ByVal p_SearchIndex As Int32)
        Dim oHKB_Capture_Update_LandingRecord_Proc As New HKB_Capture_Update_LandingRecord_Proc
        ' Resolved on the request thread for the same reason as in the keyword class: the
        ' background thread has no HttpContext for MapPath.
        oHKB_Capture_Update_LandingRecord_Proc.m_LandingRecord_Path = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
        oHKB_Capture_Update_LandingRecord_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/hkb_Capture_Class.txt")
        oHKB_Capture_Update_LandingRecord_Proc.m_SearchEngine = p_SearchEngine
        oHKB_Capture_Update_LandingRecord_Proc.m_KeywordString = HttpUtility.UrlDecode(p_KeywordString)
        oHKB_Capture_Update_LandingRecord_Proc.m_LandingPage = p_LandingPage
        oHKB_Capture_Update_LandingRecord_Proc.m_SearchIndex = p_SearchIndex
        Dim t1 As New System.Threading.Thread(AddressOf oHKB_Capture_Update_LandingRecord_Proc.update_LandingRecord_XML_ThreadProc)
        t1.Name = "update_LandingRecord_XML"
        t1.IsBackground = True
        t1.Start()
    End Sub

    ''' <summary>
    ''' Either updates the first record whose page matches or appends a new record, then rewrites
    ''' the whole file once. It has a single write at the end instead of one write per path.
    ''' </summary>
    Private Sub update_LandingRecord_XML_ThreadProc()
        Dim oStreamReader As StreamReader = Nothing
        Dim oStreamWriter As StreamWriter = Nothing
        Dim obj_Lock As Boolean = False
        Try
            ' Held from the read through the write, so no other thread of this class can change
            ' the file in between.
            Monitor.Enter(s_FileLock, obj_Lock)
            Dim oXmlSerializer_Read As XmlSerializer = Nothing
            oXmlSerializer_Read = New XmlSerializer(GetType(LandingRecordData))
            AddHandler oXmlSerializer_Read.UnknownNode, AddressOf Me.serializer_UnknownNode
            AddHandler oXmlSerializer_Read.UnknownAttribute, AddressOf Me.serializer_UnknownAttribute
            oStreamReader = New StreamReader(m_LandingRecord_Path)
            Dim oLandingRecordData As New LandingRecordData
            ' Unknown nodes and attributes were routed to the no-op handlers before this call, so
            ' extra XML in the file does not stop it from loading.
            oLandingRecordData = oXmlSerializer_Read.Deserialize(oStreamReader)
            ' Closed before the writer later truncates the same path.
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
            End If
            Dim oLandingRecordDataLandingRecord() As LandingRecordDataLandingRecord = Nothing
            oLandingRecordDataLandingRecord = oLandingRecordData.LandingRecord
            ' A file with no records deserializes to Nothing, which is counted as 0 so the loop
            ' below is skipped.
            Dim oLandingRecordDataLandingRecord_Length As Int32 = If(oLandingRecordDataLandingRecord Is Nothing, 0, oLandingRecordDataLandingRecord.Length)
            Dim x_LandingPage As String = Nothing
            Dim x_SearchEngine As String = Nothing
            Dim x_KeywordString As String = Nothing
            Dim x_Date As String = Nothing
            Dim x_Time As String = Nothing
            Dim x_Count As Integer = Nothing
            Dim x_Index As Integer = Nothing
            Dim x_KeywordString_Array As String = Nothing
            Dim x_KeywordString_Count As Integer = Nothing
            ' Both stamps are taken once, before the loop, and shared by the update and create
            ' paths.
            Dim x_Date_Now As String = System.DateTime.Now.ToString("yyyy-MM-dd")
            Dim x_Time_Now As String = System.DateTime.Now.ToString("HH:mm:ss")
            Dim x_Create_Record As Boolean = True
            Dim oLandingRecordDataLandingRecord_Int As Integer
            ' Only the first case-insensitive page match is updated. With no records the loop
            ' never runs, x_Create_Record stays True, and the file is rewritten with a new
            ' record.
            For oLandingRecordDataLandingRecord_Int = 0 To oLandingRecordDataLandingRecord_Length - 1
                x_LandingPage = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).LandingPage
                x_SearchEngine = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).SearchEngine
                x_KeywordString = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Keyword_String
                x_Date = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Date
                x_Time = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Time
                x_Count = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Count
                x_Index = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Index
                ' Only the record that matches is changed, and fields read from earlier records
                ' that did not match are simply overwritten on the next pass.
                If String.Compare(m_LandingPage, x_LandingPage, True) = 0 Then
                    x_Create_Record = False
                    x_KeywordString_Array = oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Keyword_String
                    x_Count = x_Count + 1
                    ' The new keyword is appended in brackets after a comma and is never
                    ' deduplicated. A record holding "[shoes]" that gets a landing for "boots"
                    ' becomes "[shoes], [boots]", and a repeat of "shoes" adds a second "[shoes]".
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Keyword_String = x_KeywordString & ", " & "[" & m_KeywordString & "]"
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Count = x_Count
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Date = x_Date_Now
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Time = x_Time_Now
                    ' Index is written back with the value it already held, so the search index
                    ' recorded on the page's first landing is kept. The search engine, on the
                    ' other hand, is replaced with the latest one.
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).Index = x_Index
                    oLandingRecordDataLandingRecord(oLandingRecordDataLandingRecord_Int).SearchEngine = m_SearchEngine
                    Exit For
                Else
                    x_Create_Record = True
                End If
            Next
            ' Stores the array, with any in-place update, back on the document before the create
            ' branch may replace it with a larger array.
            oLandingRecordData.LandingRecord = oLandingRecordDataLandingRecord
            ' True when there were no records or no page matched. A new record then starts with
            ' count 1 and the current search index.
            If x_Create_Record Then
                Dim oLandingRecordDataLandingRecord_In As LandingRecordDataLandingRecord() = Nothing
                oLandingRecordDataLandingRecord_In = oLandingRecordDataLandingRecord
                Dim x_Length As Int32 = 0
                ' Array.Resize allocates a new array, copying any existing elements, so this works
                ' when the source is Nothing as well as when it holds records. Growing from four
                ' records to five makes x_Length 5, and the new record goes at index 4.
                Array.Resize(oLandingRecordDataLandingRecord_In, oLandingRecordDataLandingRecord_Length + 1)
                x_Length = oLandingRecordDataLandingRecord_In.GetLength(0)
                oLandingRecordDataLandingRecord_In(x_Length - 1) = New LandingRecordDataLandingRecord
                oLandingRecordDataLandingRecord_In(x_Length - 1).LandingPage = m_LandingPage
                oLandingRecordDataLandingRecord_In(x_Length - 1).SearchEngine = m_SearchEngine
                ' The keyword list starts as a single bracketed entry, the same form the update
                ' path appends, so the list stays uniform.
                oLandingRecordDataLandingRecord_In(x_Length - 1).Keyword_String = "[" & m_KeywordString & "]"
                oLandingRecordDataLandingRecord_In(x_Length - 1).Count = 1
                oLandingRecordDataLandingRecord_In(x_Length - 1).Index = m_SearchIndex
                oLandingRecordDataLandingRecord_In(x_Length - 1).Date = x_Date_Now
                oLandingRecordDataLandingRecord_In(x_Length - 1).Time = x_Time_Now
                ' The enlarged array replaces the one assigned before the If, so the new record is
                ' included when the document is serialized.
                oLandingRecordData.LandingRecord = oLandingRecordDataLandingRecord_In
            End If
            Dim oXmlSerializer_Write As XmlSerializer = Nothing
            oXmlSerializer_Write = New XmlSerializer(GetType(LandingRecordData))
            ' Opening the writer truncates the file, and the full document, with the updated or
            ' new record, replaces it.
            oStreamWriter = New StreamWriter(m_LandingRecord_Path)
            oXmlSerializer_Write.Serialize(oStreamWriter, oLandingRecordData)
            ' On the normal path the reader is already closed, so this only disposes it and clears
            ' the reference.
            If oStreamReader IsNot Nothing Then
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
            ' Closing the writer flushes the XML to disk before Finally releases the lock.
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                If oStreamWriter IsNot Nothing Then
                    oStreamWriter.Dispose()
                    If oStreamWriter IsNot Nothing Then
                        oStreamWriter = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ' Both streams are closed here if an exception left them open, so the file handle is
            ' released before the next thread takes the lock.
            If oStreamReader IsNot Nothing Then
                oStreamReader.Close()
                If oStreamReader IsNot Nothing Then
                    oStreamReader.Dispose()
                    If oStreamReader IsNot Nothing Then
                        oStreamReader = Nothing
                    End If
                End If
            End If
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                If oStreamWriter IsNot Nothing Then
                    oStreamWriter.Dispose()
                    If oStreamWriter IsNot Nothing Then
                        oStreamWriter = Nothing
                    End If
                End If
            End If
            ' Recorded and not rethrown, so failures stay inside the background thread and never
            ' reach the request that started it.
            HKB_Capture_Update_LandingRecord_Error(m_ErrorLog_Path, ex.Message.ToString(), ex.StackTrace.ToString())
        Finally
            ' The lock is released only if it was actually acquired.
            If obj_Lock Then
                Monitor.Exit(s_FileLock)
            End If
        End Try
    End Sub
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nt As XmlNodeType = e.NodeType
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
    ''' <summary>
    ''' Writes the timestamped message and bracketed stack trace to the log in append mode. Errors
    ''' while logging are swallowed so that this method never throws from the Catch block that calls
    ''' it.
    ''' </summary>
    Private Sub HKB_Capture_Update_LandingRecord_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim oStreamWriter As StreamWriter = Nothing
        Try
            Dim x_TimeStamp_Date As Date = Nothing
            Dim x_TimeStamp_Time As Date = Nothing
            x_TimeStamp_Date = System.DateTime.Now.ToString("yyyy-MM-dd")
            x_TimeStamp_Time = System.DateTime.Now.ToString("HH:mm:ss")
            oStreamWriter = New StreamWriter(m_ErrorLog_Path, True)
            oStreamWriter.WriteLine(x_TimeStamp_Date & " - " & x_TimeStamp_Time & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
            oStreamWriter.Flush()
            oStreamWriter.Close()
        Catch ex As Exception
        Finally
            If oStreamWriter IsNot Nothing Then
                oStreamWriter.Close()
                oStreamWriter.Dispose()
                oStreamWriter = Nothing
            End If
        End Try
    End Sub

End Class
End Namespace
