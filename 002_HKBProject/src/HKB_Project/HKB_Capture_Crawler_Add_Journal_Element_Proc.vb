' Appends one visit record for a search bot to an XML journal on disk without blocking the web
' request. The public method copies the visit details, along with the journal and error-log paths,
' into a fresh instance and then starts a background thread on that instance. The thread takes a
' lock shared by every instance of the class. It deserializes the whole journal, appends a record
' stamped with the current date and time, and writes the whole journal back. A failure is appended
' to a text error log and is not raised to the caller.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Threading

Namespace HKB_Project

Public Class HKB_Capture_Crawler_Add_Journal_Element_Proc

    ''' <summary>
    ''' Shared, so every worker thread of this class, from any request, waits on the same lock. This
    ''' keeps two visits from reading the same journal and each writing back a copy that lacks the
    ''' other's record.
    ''' </summary>
    Private Shared ReadOnly m_FileLock As New Object
    ''' <summary>
    ''' Physical path of the journal, resolved by the public method before the worker starts.
    ''' </summary>
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    '==============================
    '==============================
    Private m_Bot_Name As String
    Private m_Bot_Name_Version As String
    Private m_Bot_Version As String
    Private m_Bot_Help_Url As String
    Private m_Landing_Page As String
    Private m_RawData As String
    Private m_Source_IPAddress As String

    '==============================
    '==============================
    Public Sub add_SearchBotJournel_Element(ByVal p_Bot_Name As String, ByVal p_Bot_Name_Version As String, ByVal p_Bot_Version As String, ByVal p_Bot_Help_Url As String, ByVal p_Landing_Page As String, ByVal p_RawData As String, ByVal p_Source_IPAddress As String)

        ' A new instance, not Me, carries the data, so each visit's worker thread has its own
        ' fields and concurrent calls cannot overwrite each other's values.
        Dim HKB_Capture_Crawler_Add_Journal_Element_Proc As New HKB_Capture_Crawler_Add_Journal_Element_Proc
        ' Paths are mapped here on the calling thread, which has the current HttpContext; the
        ' worker only reads the stored strings.
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        '==========================================
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Bot_Name = p_Bot_Name
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Bot_Name_Version = p_Bot_Name_Version
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Bot_Version = p_Bot_Version
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Bot_Help_Url = p_Bot_Help_Url
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Landing_Page = p_Landing_Page
        ' Raw data is URL-decoded once here, so the journal stores the decoded text rather than
        ' the form it arrived in.
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_RawData = HttpUtility.UrlDecode(p_RawData)
        HKB_Capture_Crawler_Add_Journal_Element_Proc.m_Source_IPAddress = p_Source_IPAddress
        '==========================================
        Dim workerThread As New Thread(AddressOf HKB_Capture_Crawler_Add_Journal_Element_Proc.add_SearchBotJournal_Element_ThreadProc)
        workerThread.Name = "add_SearchBotJournal_Element"
        ' A background thread does not keep the process running, so a write still pending at
        ' shutdown can be lost. The caller returns as soon as the thread starts and never learns
        ' whether the record was written.
        workerThread.IsBackground = True
        workerThread.Start()
    End Sub
    '------------------
    Private Sub add_SearchBotJournal_Element_ThreadProc()

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim lockTaken As Boolean = False
        Try

            ' lockTaken becomes True only once the lock is actually held. The Finally block
            ' releases the lock only in that case, so a failure before acquisition never calls
            ' Monitor.Exit on an unheld lock.
            Monitor.Enter(m_FileLock, lockTaken)
            '==========================================
            Dim v_Date As String = DateTime.Now.ToString("yyyy-MM-dd")
            Dim v_Time As String = DateTime.Now.ToString("HH:mm:ss")
            '-------------------------------
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(SearchBot_Journel))
            ' These handlers read the event data and take no other action. Elements or attributes
            ' that the journal types do not map are passed over while the rest of the file is
            ' still loaded.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' The reader is closed before the journal is written back to the same path. The whole
            ' journal must be in memory by then, because writing it back replaces the file.
            reader = New StreamReader(m_DataLocation)
            Dim v_SearchBot_Journel_Working As SearchBot_Journel = New SearchBot_Journel()
            v_SearchBot_Journel_Working = CType(serializer.Deserialize(reader), SearchBot_Journel)
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            '------------------------
            Dim ArrSearchBot_Record() As SearchBot_JournelSearchBot_Record = Nothing
            Dim myCount As Integer = 0
            ArrSearchBot_Record = v_SearchBot_Journel_Working.SearchBot_Record
            ' If the journal holds no records the array comes back as Nothing, so it starts empty.
            If ArrSearchBot_Record Is Nothing Then
                ArrSearchBot_Record = New SearchBot_JournelSearchBot_Record() {}
            End If
            myCount = ArrSearchBot_Record.Length - 1
            ' Grows the array by one slot at the end. With 3 stored records the length becomes 4
            ' and the new record is filled at index 3; an empty journal gives a single record at
            ' index 0.
            Array.Resize(ArrSearchBot_Record, ArrSearchBot_Record.Length + 1)
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1) = New SearchBot_JournelSearchBot_Record
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Bot_Name = m_Bot_Name
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Bot_Name_Version = m_Bot_Name_Version
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Bot_Version = m_Bot_Version
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Bot_Help_Url = m_Bot_Help_Url
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Visit_Date = v_Date
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Visit_Time = v_Time
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Landing_Page = m_Landing_Page
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).RawData = m_RawData
            ArrSearchBot_Record(ArrSearchBot_Record.Length - 1).Source_IPAddress = m_Source_IPAddress
            '-------------------------------
            v_SearchBot_Journel_Working.SearchBot_Record = ArrSearchBot_Record
            '===========
            Dim serialize As XmlSerializer = Nothing
            serialize = New XmlSerializer(GetType(SearchBot_Journel))
            AddHandler serialize.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serialize.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' The complete journal is serialized into memory first and then written back over the
            ' file on every visit.
            Dim buffer As New MemoryStream()
            ' The XML is built in memory first, so the file is replaced only after serialization
            ' has fully succeeded. If Serialize throws, the journal on disk keeps its previous
            ' content.
            writer = New StreamWriter(buffer)
            serialize.Serialize(writer, v_SearchBot_Journel_Working)
            ' Flush moves the writer's buffered text into the MemoryStream; without it ToArray
            ' could return truncated XML.
            writer.Flush()
            ' WriteAllBytes creates or truncates the file and writes the complete journal, so the
            ' file grows by one record per visit.
            File.WriteAllBytes(m_DataLocation, buffer.ToArray())
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader = Nothing
            End If
            '-----------------------
            If Not (writer Is Nothing) Then
                writer.Close()
            End If
            If Not (writer Is Nothing) Then
                writer.Dispose()
            End If
            If Not (writer Is Nothing) Then
                writer = Nothing
            End If
        Catch ex As Exception
            ' On failure both streams are closed so the file is not left open, and then the
            ' message and stack trace go to the error log. The exception is not rethrown, so the
            ' worker thread ends normally.
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader = Nothing
            End If
            '----------------
            If Not (writer Is Nothing) Then
                writer.Close()
            End If
            If Not (writer Is Nothing) Then
                writer.Dispose()
            End If
            If Not (writer Is Nothing) Then
                writer = Nothing
            End If
            HKB_Capture_Add_LandingJournal_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
        Finally
            If lockTaken Then
                Monitor.Exit(m_FileLock)
            End If
        End Try
    End Sub
    '------------------
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nodeType As XmlNodeType = e.NodeType
    End Sub
    '------------------
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
    ''' <summary>
    ''' Appends one entry to the text log: the date and time, the message, and then the stack trace
    ''' in brackets on the next line. The True argument opens the file for appending and creates it
    ''' if it is absent. Any exception raised while logging is caught and dropped, so logging never
    ''' throws out of the worker thread.
    ''' </summary>
    Private Sub HKB_Capture_Add_LandingJournal_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim writer As StreamWriter = Nothing
        Try
            Dim m_Date As Date = Date.Now.ToString("yyyy-MM-dd")
            Dim m_Time As Date = Date.Now.ToString("HH:mm:ss")
            writer = New StreamWriter(m_ErrorLog_Path, True)
            writer.WriteLine(m_Date & " - " & m_Time & ": " & m_ErrorMessage & vbCrLf & "[" & m_StackTrace & "]")
            writer.Flush()
            writer.Close()
        Catch ex As Exception

        Finally
            If Not (writer Is Nothing) Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
        End Try
    End Sub

    '==============================
    '==============================

End Class

End Namespace
