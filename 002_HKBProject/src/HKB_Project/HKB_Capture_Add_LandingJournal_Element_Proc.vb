' Appends one landing-journal entry per call to an XML file, on a background thread. The public
' method runs on the request thread. It resolves the file paths, copies its arguments onto a fresh
' instance and starts a thread on that instance's worker method. The worker holds a lock shared by
' all instances while it deserializes the whole journal, adds one element and rewrites the file.
' Any exception goes to a text log.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web
Imports System.Web.HttpContext
Imports System.Threading

Namespace HKB_Project
Public Class HKB_Capture_Add_LandingJournal_Element_Proc

    'PURPOSE: TO ach5ndles records somes from the blog.aspx pages. 

    Private Shared ReadOnly m_SyncRoot As New Object
    Private m_LandingJournal_Path As String
    Private m_ErrorLog_Path As String
    Private m_LandingPage As String
    Private m_SearchEngine As String
    Private m_Keyword_String As String
    Private m_SearchIndexString As String
    Private m_Raw_Data As String
    Private m_Source_IPAddress As String

    'SECTION: FUNCTION THAT INSERTS A NEW JOURNAL ELEMENT TO XML FILE
    Public Sub Add_LandingJournel_Element(ByVal p_LandingPage As String, ByVal p_SearchEngine As String, _
            ByVal p_Keyword_String As String, ByVal p_SearchIndexString As String, _
            ByVal p_Raw_Data As String, ByVal p_Source_IPAddress As String)
        Dim t As Thread
        ' Each call gets a new instance, so each thread has its own copy of the fields and
        ' concurrent requests don't overwrite each other's values.
        Dim x As New HKB_Capture_Add_LandingJournal_Element_Proc
        ' Paths are resolved here because HttpContext.Current belongs to the request thread and is
        ' not available inside the worker thread.
        x.m_LandingJournal_Path = Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        x.m_ErrorLog_Path = Current.Server.MapPath("~/cyneVik/HKB/logs/hkb_Capture_Class.txt")
        x.m_LandingPage = p_LandingPage
        x.m_SearchEngine = p_SearchEngine
        ' Only the keyword is URL-decoded, so "red%20shoes" is stored as "red shoes". The other
        ' arguments are stored as given.
        x.m_Keyword_String = HttpUtility.UrlDecode(p_Keyword_String)
        x.m_SearchIndexString = p_SearchIndexString
        x.m_Raw_Data = p_Raw_Data
        x.m_Source_IPAddress = p_Source_IPAddress

        t = New System.Threading.Thread(AddressOf x.add_LandingJournal_Element_ThreadProc)
        t.Name = "add_LandingJournal_XML"
        t.IsBackground = True
        t.Start()
    End Sub
    Private Sub add_LandingJournal_Element_ThreadProc()
        Dim lock_taken As Boolean = False
        Dim reader As StreamReader = Nothing 'INSTANTIATE IO OBJECTS
        Dim writer As StreamWriter = Nothing 'INSTANTIATE IO OBJECTS
        Try
            ' lock_taken becomes True only if the lock is actually acquired, so the Finally block
            ' releases it only in that case.
            Monitor.Enter(m_SyncRoot, lock_taken)

            Dim Collection_Of_LandingJournelDataLandingJournel As LandingJournelDataLandingJournel() 'INSTANTIATE TEMP ARRAY
            Dim index As Integer 'INITIALIZE

            Dim c_Date As String = DateTime.Now.ToString("yyyy-MM-dd")
            Dim c_Time As String = DateTime.Now.ToString("HH:mm:ss")
            ' Convert.ToInt32 turns Nothing into 0. A non-numeric string such as "abc" throws
            ' here, so the exception is logged and no entry is written.
            Dim SearchIndex = Convert.ToInt32(m_SearchIndexString)

            Dim serializer1 As New XmlSerializer(GetType(LandingJournelData)) 'INSTANTIATE CLASS SERIALIZER
            AddHandler serializer1.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer1.UnknownAttribute, AddressOf serializer_UnknownAttribute
            ' The journal file must already exist and deserialize to the root type. Otherwise the
            ' exception is logged and the file is left unchanged.
            reader = New StreamReader(m_LandingJournal_Path)
            Dim Journel As LandingJournelData = Nothing 'INSTANTIATE CONTAINER CLASS/OBJECR FOR UNSERIALIZED/DESERIALIZED XML ELEMENT(s)
            Journel = New LandingJournelData
            Journel = DirectCast(serializer1.Deserialize(reader), LandingJournelData) 'UNSERIALIZE THE XML FILE.
            If reader IsNot Nothing Then reader.Close() 'CLOSE READER IF NOT CLOSED

            Collection_Of_LandingJournelDataLandingJournel = Journel.LandingJournel 'ASSIGN ALL JOURNEL elements/XML-nodes TO ARRAY
            ' A Nothing array gives index 0, and Array.Resize then creates a one-element array.
            ' With three existing entries, index is 3 and the new entry takes the last slot of the
            ' resized four-element array.
            index = If(Collection_Of_LandingJournelDataLandingJournel Is Nothing, 0, Collection_Of_LandingJournelDataLandingJournel.Length)
            Array.Resize(Collection_Of_LandingJournelDataLandingJournel, index + 1) 'RESIZE TO INCREASE ELEMENT OF THE ARRAY
            Collection_Of_LandingJournelDataLandingJournel(index) = New LandingJournelDataLandingJournel 'CREATE ANEW ELEMENT/XML-Node
            Collection_Of_LandingJournelDataLandingJournel(index).LandingPage = m_LandingPage
            Collection_Of_LandingJournelDataLandingJournel(index).SearchEngine = m_SearchEngine
            Collection_Of_LandingJournelDataLandingJournel(index).Keyword_String = m_Keyword_String
            Collection_Of_LandingJournelDataLandingJournel(index).Raw_Data = m_Raw_Data
            ' Date and time come from separate reads of DateTime.Now, turned into text and back.
            ' So Date holds only the day and Time only the time of day.
            Collection_Of_LandingJournelDataLandingJournel(index).Date = CDate(c_Date)
            Collection_Of_LandingJournelDataLandingJournel(index).Time = CDate(c_Time)
            Collection_Of_LandingJournelDataLandingJournel(index).Count = 1
            Collection_Of_LandingJournelDataLandingJournel(index).Index = SearchIndex
            Collection_Of_LandingJournelDataLandingJournel(index).Source_IPAddress = m_Source_IPAddress
            Journel.LandingJournel = Collection_Of_LandingJournelDataLandingJournel  'SAVE ALL THOSE JORNEL NEW (record)
            Dim serializer2 As New XmlSerializer(GetType(LandingJournelData)) 'SERIALIZE THE NEW

            ' Opening without the append flag truncates the file, so the full document, old
            ' entries plus the new one, is written back.
            writer = New StreamWriter(m_LandingJournal_Path) 'OPEN THE XML FILE TO WRITER
            serializer2.Serialize(writer, Journel) 'APPEND THE NEW JORNEL (record). MARK THE TIME STAMP THAT RECORD WAS CREATED

            If reader IsNot Nothing Then reader.Dispose()
            If reader IsNot Nothing Then reader = Nothing
            If writer IsNot Nothing Then writer.Close()
            If writer IsNot Nothing Then writer.Dispose()
            If writer IsNot Nothing Then writer = Nothing
            Exit Sub
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If reader IsNot Nothing Then reader.Dispose()
            If reader IsNot Nothing Then reader = Nothing
            If writer IsNot Nothing Then writer.Close()
            If writer IsNot Nothing Then writer.Dispose()
            If writer IsNot Nothing Then writer = Nothing
            ' The exception is logged and not rethrown, so nothing escapes the background thread.
            HKB_Capture_Add_LandingJournal_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString) 'WRITE TO ERROR LOG IF THERE IS AN EXCEPTION                            
        Finally
            If lock_taken Then Monitor.Exit(m_SyncRoot)
        End Try
    End Sub

    ''' <summary>
    ''' Both handlers only read a value from the event arguments and take no other action.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
        Dim node As System.Xml.XmlNodeType = e.NodeType
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub
    'ERROR HANDLING PROCESS.
    Private Sub HKB_Capture_Add_LandingJournal_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        ' Opens the log in append mode and writes one timestamped line: the message, then the
        ' stack trace in brackets. Any failure while logging is caught and dropped.
        Dim writer3 As StreamWriter = Nothing
        Try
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
