' Records each backlink visit as a new element in an XML file, off the request thread. The public
' method takes the referrer, landing page and query-string values, reads the client address from
' the current request, copies them onto a fresh instance and starts a background thread. Under a
' lock shared by all instances, that thread parses the referring domain, deserializes the whole
' backlink file, appends one record and rewrites the file. Failures go to a text log.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web
Imports System.Web.HttpContext
Imports System.Text.RegularExpressions
Imports System.Threading


Namespace HKB_Project
Public Class HKB_Capture_Update_Backlink_Record_Proc

    ''' <summary>
    ''' One lock for every instance serializes the read-append-rewrite cycle, so concurrent visits
    ''' don't lose each other's records.
    ''' </summary>
    Private Shared ReadOnly m_SyncRoot As New Object
    Private m_BacklinkJournel_Path As String
    Private m_ErrorLog_Path As String
    Private m_Raw_URLData As String
    Private m_Landing_Page As String
    Private m_QS_Name As String
    Private m_QS_Value As String
    Private m_Source_IPAddress As String

    Public Sub update_BacklinkRecord_Journal_XML(ByVal p_URL_Referer As String, ByVal p_Landing_Page As String, ByVal p_QS_Name As String, ByVal p_QS_Value As String)
        Dim t As Thread
        Dim x As New HKB_Capture_Update_Backlink_Record_Proc
        ' The paths and the client address are read here, on the request thread, because
        ' HttpContext.Current isn't available inside the worker thread.
        x.m_BacklinkJournel_Path = Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")
        x.m_ErrorLog_Path = Current.Server.MapPath("~/cyneVik/HKB/logs/hkb_Capture_Class.txt")
        x.m_Raw_URLData = p_URL_Referer
        ' Only the landing page is URL-decoded. The referrer is stored as given and is also parsed
        ' for its domain on the worker thread.
        x.m_Landing_Page = HttpUtility.UrlDecode(p_Landing_Page)
        x.m_QS_Name = p_QS_Name
        x.m_QS_Value = p_QS_Value
        x.m_Source_IPAddress = Current.Request.UserHostAddress

        t = New System.Threading.Thread(AddressOf x.update_BacklinkRecord_XML_ThreadProc)
        t.Name = "update_BacklinkRecord_XML"
        t.IsBackground = True
        t.Start()
    End Sub
    'SECTION: SUBROUTINE FOR UPDATING SEARCH ENGINE recrod.xml FILE - update_BacklinkRecord_XML()
    Private Sub update_BacklinkRecord_XML_ThreadProc()
        Dim reader As StreamReader = Nothing 'INSTANTIATE IO OBJECT
        Dim lock_taken As Boolean = False
        Dim writer As StreamWriter = Nothing 'INSTANTIATE IO OBJECT
        Try
            Monitor.Enter(m_SyncRoot, lock_taken)

            Dim BackLink_Website As String = Nothing

            Dim search_Operator As String = "(?<Protocol>\w+):\/\/(?<Domain>[\w.\-]+\/?)\S*(?x)/"
            ' A Nothing referrer makes Regex.Match throw, so the exception is logged and nothing
            ' is written.
            Dim result As Match = Regex.Match(m_Raw_URLData, search_Operator)
            Dim protocol As String = result.Groups("Protocol").ToString.ToLower

            BackLink_Website = result.Groups("Domain").ToString.ToLower
            BackLink_Website = BackLink_Website.Replace("/", "")

            Dim serializer1 As New XmlSerializer(GetType(HKB_BackLink)) 'INSTANTIATE CLASS SERIALIZER
            AddHandler serializer1.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer1.UnknownAttribute, AddressOf serializer_UnknownAttribute
            ' The backlink file must already exist and deserialize to the root type. Otherwise the
            ' exception is logged and the file is left unchanged.
            reader = New StreamReader(m_BacklinkJournel_Path)
            Dim QueryStringSet As HKB_BackLink = Nothing 'INSTANTIATE CONTAINER CLASS/OBJECR FOR UNSERIALIZED/DESERIALIZED XML ELEMENT(s)
            QueryStringSet = New HKB_BackLink
            QueryStringSet = DirectCast(serializer1.Deserialize(reader), HKB_BackLink) 'UNSERIALIZE THE XML FILE. SO THAT YOU CAN UPDATE IT.            
            If reader IsNot Nothing Then reader.Close() 'CLOSE READER IF NOT CLOSED

            Dim BackLinkRateCount As Integer = 0
            Dim Collection_Of_BackLinks As HKB_BackLinkBackLink_Record() = Nothing 'NULLIFY FILE BEFORE INSTANTIAING IT
            Collection_Of_BackLinks = QueryStringSet.BackLink_Record 'INSTANTIATE TEMP ARRAY. ASSIGN ALL CUSTOME XML TAGS TO TEMP ARRAY Journals.JournelData() 
            Dim index As Integer = If(Collection_Of_BackLinks Is Nothing, 0, Collection_Of_BackLinks.GetLength(0))
            Array.Resize(Collection_Of_BackLinks, index + 1) 'RESIZE INCREASE TEMP ARRAY FROM array_starting_index TO PROPER VISITOR ARRAY.
            ' After the resize, BackLinkRateCount is index + 1. With 5 existing records it is 6,
            ' and the new record goes in slot 5. A Nothing array gives a one-element array, filled
            ' at slot 0.
            BackLinkRateCount = Collection_Of_BackLinks.GetLength(0)
            Collection_Of_BackLinks(BackLinkRateCount - 1) = New HKB_BackLinkBackLink_Record 'CREATE ANEW ELEMENT/XML-Node
            Collection_Of_BackLinks(BackLinkRateCount - 1).BackLink_Website = BackLink_Website
            Collection_Of_BackLinks(BackLinkRateCount - 1).Campaign = m_QS_Value
            Collection_Of_BackLinks(BackLinkRateCount - 1).URL_Referrer = m_Raw_URLData
            Collection_Of_BackLinks(BackLinkRateCount - 1).LandingPage = m_Landing_Page
            ' Date and time come from separate reads of DateTime.Now, turned into text and back.
            ' So DateLanded holds only the day and TimeLanded only the time of day.
            Collection_Of_BackLinks(BackLinkRateCount - 1).DateLanded = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Collection_Of_BackLinks(BackLinkRateCount - 1).TimeLanded = CDate(DateTime.Now.ToString("HH:mm:ss"))
            Collection_Of_BackLinks(BackLinkRateCount - 1).IPAddress = m_Source_IPAddress

            QueryStringSet.BackLink_Record = Collection_Of_BackLinks  'SAVE ALL THOSE JORNEL NEW (record)        
            Dim serializer2 As New XmlSerializer(GetType(HKB_BackLink)) 'SERIALIZE THE NEW
            ' Opening without the append flag truncates the file, so the full document, existing
            ' records plus the new one, is rewritten.
            writer = New StreamWriter(m_BacklinkJournel_Path) 'OPEN THE XML FILE TO WRITER
            serializer2.Serialize(writer, QueryStringSet) 'APPEND THE NEW JORNEL (record). MARK THE TIME STAMP THAT RECORD WAS CREATED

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
            HKB_Capture_Update_Backlink_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString) 'WRITE TO ERROR LOG IF THERE IS AN EXCEPTION                            
        Finally
            If lock_taken Then Monitor.Exit(m_SyncRoot)
        End Try
    End Sub

    'SECTION: end-user-END PROCESS --start--

    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
        Dim node As System.Xml.XmlNodeType = e.NodeType
    End Sub
    ''' <summary>
    ''' Both handlers only read a value from the event arguments and take no other action.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

    'ERROR HANDLING PROCESS.
    Private Sub HKB_Capture_Update_Backlink_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        ' Appends one timestamped line with the message and the bracketed stack trace. Any failure
        ' while logging is caught and dropped.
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
