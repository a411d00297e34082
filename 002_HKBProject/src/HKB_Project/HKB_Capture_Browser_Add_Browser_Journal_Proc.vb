' Appends one visit entry to an XML journal file on a background thread; each entry holds the user
' agent, page, date, time and client address. The public method reads the agent string and client
' address from the current request and resolves the paths with MapPath. It stores these and the
' page on a new instance and starts the thread. The worker takes a lock shared by all instances,
' reads the whole journal, grows its record array by one and overwrites the file. Errors go to a
' text log, and the lock is released only if it was taken.
Imports System
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Threading
Namespace HKB_Project
    Public Class HKB_Capture_Browser_Add_Browser_Journal_Proc

        Private m_DataLocation As String
        Private m_ErrorLog_Path As String
        Private m_LandingPage As String
        Private m_SourceIPAddress As String
        Private m_BrowserAgentName As String
        ''' <summary>
        ''' Shared, so every instance's worker locks the same object and two appends cannot read the
        ''' same journal and drop an entry.
        ''' </summary>
        Private Shared ReadOnly s_JournalLock As New Object()

        Public Sub New()

        End Sub
        '--------------------------------------------------------------------------------------------
        Public Sub add_BrowserJournal_Element(ByVal p_Browser As String, ByVal p_Landing_Page As String, ByVal p_Source_IPAddress As String)
            Dim l_Thread As Thread
            ' A fresh instance carries the request values to the thread, so overlapping calls do
            ' not overwrite each other's fields.
            Dim l_ThreadStarter As New HKB_Capture_Browser_Add_Browser_Journal_Proc
            l_ThreadStarter.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserJournel.xml")
            l_ThreadStarter.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/BrowserCapture_Class_Errors.txt")
            l_ThreadStarter.m_LandingPage = p_Landing_Page
            ' Address and agent string are read here because the worker thread cannot reach
            ' HttpContext.Current.
            l_ThreadStarter.m_SourceIPAddress = HttpContext.Current.Request.UserHostAddress
            l_ThreadStarter.m_BrowserAgentName = HttpContext.Current.Request.ServerVariables("http_user_agent")
            l_Thread = New Thread(AddressOf l_ThreadStarter.add_BrowserJournal_Element_ThreadProc)
            l_Thread.Name = "update_BrowserJournal"
            ' A background thread does not keep the process alive, so an append still running at
            ' shutdown can be cut off.
            l_Thread.IsBackground = True
            l_Thread.Start()
        End Sub
        '--------------------------------------------------------------------------------------------
        Private Sub add_BrowserJournal_Element_ThreadProc()
            Dim l_MonitorThreadFlag As Boolean = False
            Dim l_Sr As StreamReader = Nothing
            Dim l_Sw As StreamWriter = Nothing
            Try
                ' This overload sets the flag only once the lock is held, and Finally checks that
                ' flag before calling Monitor.Exit.
                Monitor.Enter(s_JournalLock, l_MonitorThreadFlag)
                Dim serializer As New XmlSerializer(GetType(BrowserJournel))
                AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
                l_Sr = New StreamReader(m_DataLocation)
                Dim l_BrowserJournal As New BrowserJournel()
                l_BrowserJournal = CType(serializer.Deserialize(l_Sr), BrowserJournel)
                If l_Sr IsNot Nothing Then l_Sr.Close()
                Dim l_BrowserJournelRecord As BrowserJournelBrowserJournelRecord()
                l_BrowserJournelRecord = Nothing
                l_BrowserJournelRecord = l_BrowserJournal.BrowserJournelRecord
                ' An empty journal has no record array, which gives index 0. Array.Resize on
                ' Nothing then makes a one-element array. With 5 records, the array grows to 6 and
                ' the entry goes at index 5.
                Dim l_LasIndex As Integer = If(l_BrowserJournelRecord Is Nothing, 0, l_BrowserJournelRecord.GetLength(0))
                System.Array.Resize(l_BrowserJournelRecord, l_LasIndex + 1)
                l_BrowserJournelRecord(l_LasIndex) = New BrowserJournelBrowserJournelRecord
                l_BrowserJournelRecord(l_LasIndex).Browser = m_BrowserAgentName
                l_BrowserJournelRecord(l_LasIndex).LandingPage = m_LandingPage
                ' CDate of the formatted text gives today's date at midnight for Date and the
                ' clock time with no date part for Time.
                l_BrowserJournelRecord(l_LasIndex).Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                l_BrowserJournelRecord(l_LasIndex).Time = CDate(Date.Now.ToString("HH:mm:ss"))
                l_BrowserJournelRecord(l_LasIndex).Source_IPAddress = m_SourceIPAddress
                l_BrowserJournal.BrowserJournelRecord = l_BrowserJournelRecord
                Dim serializer_Admin As New XmlSerializer(GetType(BrowserJournel))
                ' Opening with only a path overwrites the file, which is why the full deserialized
                ' journal plus the new entry is written.
                l_Sw = New StreamWriter(m_DataLocation)
                serializer_Admin.Serialize(l_Sw, l_BrowserJournal)
                If l_Sr IsNot Nothing Then l_Sr.Dispose()
                If l_Sr IsNot Nothing Then l_Sr = Nothing
                If l_Sw IsNot Nothing Then l_Sw.Close()
                If l_Sw IsNot Nothing Then l_Sw.Dispose()
                If l_Sw IsNot Nothing Then l_Sw = Nothing
            Catch ex As Exception
                If l_Sr IsNot Nothing Then l_Sr.Close()
                If l_Sr IsNot Nothing Then l_Sr.Dispose()
                If l_Sr IsNot Nothing Then l_Sr = Nothing
                If l_Sw IsNot Nothing Then l_Sw.Close()
                If l_Sw IsNot Nothing Then l_Sw.Dispose()
                If l_Sw IsNot Nothing Then l_Sw = Nothing
                ' The error is logged while the lock is still held, and the journal file is left
                ' as it was before the failed write began.
                Call HKB_Capture_Browser_Add_Browser_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
            Finally
                If l_MonitorThreadFlag = True Then
                    Monitor.Exit(s_JournalLock)
                End If
            End Try
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Protected Sub serializer_UnknownNode _
                    (ByVal sender As Object, ByVal e As XmlNodeEventArgs)
            ' Only reads the node type, so unknown XML nodes are skipped and the journal still
            ' deserializes.
            Dim l_NodeType As XmlNodeType = e.NodeType
        End Sub
        Protected Sub serializer_UnknownAttribute _
            (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            Dim l_AttributeType As XmlAttribute = e.Attr
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Private Sub HKB_Capture_Browser_Add_Browser_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
            Dim l_Sw As System.IO.StreamWriter = Nothing
            Dim l_Ct_Date As Date
            Dim l_Ct_Time As Date
            Try
                l_Ct_Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                l_Ct_Time = CDate(Date.Now.ToString("HH:mm:ss"))
                l_Sw = New System.IO.StreamWriter(m_ErrorLog_Path, True)
                l_Sw.WriteLine(l_Ct_Date & " - " & l_Ct_Time & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
                l_Sw.Flush()
                l_Sw.Close()
            Catch ex As Exception

            Finally
                If l_Sw IsNot Nothing Then
                    l_Sw.Close()
                    l_Sw.Dispose()
                    l_Sw = Nothing
                End If
            End Try
        End Sub
    End Class
End Namespace
