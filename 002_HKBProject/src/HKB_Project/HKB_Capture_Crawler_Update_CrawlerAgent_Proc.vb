' Records each distinct crawler user-agent string once in an XML file, together with the source IP
' address of the visit that first carried it. The public method copies the agent text and address
' into a new instance and starts a background thread on it. Under a lock shared by all instances
' of the class, the thread loads the whole list and searches for the agent with a case-insensitive
' match. Only when no match is found does it append an entry and rewrite the file. Errors are
' written to a text log rather than raised.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Threading

Namespace HKB_Project

Public Class HKB_Capture_Crawler_Update_CrawlerAgent_Proc

    ''' <summary>
    ''' Shared across instances, so two threads cannot both find the same agent missing and each
    ''' append it, nor overwrite each other's rewrite of the file.
    ''' </summary>
    Private Shared ReadOnly m_FileLock As New Object
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    '==============================
    '==============================
    Private m_RawAgent_Data As String
    Private m_Source_IPAddress As String


    '==============================
    '==============================
    Public Sub update_CrawlerAgent_Record(ByVal p_RawAgent_Data As String, ByVal p_Source_IPAddress As String)

        ' Each call gets its own instance, so the worker thread reads values that a later call
        ' cannot change.
        Dim HKB_Capture_Crawler_Update_CrawlerAgent_Proc As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
        ' Resolved on the calling thread, which has the current HttpContext; the worker only uses
        ' the stored path strings.
        HKB_Capture_Crawler_Update_CrawlerAgent_Proc.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerAgentRecord.xml")
        HKB_Capture_Crawler_Update_CrawlerAgent_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        '==========================================
        HKB_Capture_Crawler_Update_CrawlerAgent_Proc.m_RawAgent_Data = p_RawAgent_Data
        HKB_Capture_Crawler_Update_CrawlerAgent_Proc.m_Source_IPAddress = p_Source_IPAddress
        '==========================================
        Dim workerThread As New Thread(AddressOf HKB_Capture_Crawler_Update_CrawlerAgent_Proc.update_CrawlerAgent_Record_ThreadProc)
        workerThread.Name = "update_CrawlerAgent_Record"
        ' As a background thread it does not hold the process open, and the caller returns at once
        ' without any result.
        workerThread.IsBackground = True
        workerThread.Start()
    End Sub
    '------------------
    Private Sub update_CrawlerAgent_Record_ThreadProc()

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim lockTaken As Boolean = False
        Try

            ' lockTaken is True only once the lock is held, which is what the Finally block checks
            ' before calling Monitor.Exit.
            Monitor.Enter(m_FileLock, lockTaken)
            '-------------------------------
            Dim BooleanFlag As Boolean = True
            '-------------------------------
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(CrawlerAgentRecord))

            ' The handlers only read the event data, so nodes that the record types do not map are
            ' passed over while the rest of the file loads.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            reader = New StreamReader(m_DataLocation)
            Dim __CrawlerAgentRecord As CrawlerAgentRecord = Nothing
            __CrawlerAgentRecord = New CrawlerAgentRecord()
            __CrawlerAgentRecord = DirectCast(serializer.Deserialize(reader), CrawlerAgentRecord)
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            '-------------------------
            Dim ArrCrawlerAgentRecordData() As CrawlerAgentRecordCrawlerAgentRecordData = Nothing
            Dim myCount As Integer
            '-------------------------------
            ArrCrawlerAgentRecordData = __CrawlerAgentRecord.CrawlerAgentRecordData
            ' A file with no entries deserializes to Nothing here. The array then starts empty,
            ' the search loop runs zero times, and the agent is appended.
            If ArrCrawlerAgentRecordData Is Nothing Then ArrCrawlerAgentRecordData = New CrawlerAgentRecordCrawlerAgentRecordData() {}
            myCount = ArrCrawlerAgentRecordData.Length
            '---------------------
            For n As Integer = 0 To myCount - 1
                ' String.Compare with ignoreCase True returns 0 for text that differs only in
                ' case, so Bot/1.0 and bot/1.0 count as the same agent. A match clears the flag
                ' and ends the search.
                If 0 = String.Compare(m_RawAgent_Data, ArrCrawlerAgentRecordData(n).AgentName, True) Then
                    BooleanFlag = False
                    Exit For
                End If
            Next
            '--------------
            If BooleanFlag Then
                ' Runs only when no match was found. With 5 stored agents the array grows to 6 and
                ' the new agent goes at index 5. When the agent is already known, the file is not
                ' rewritten and the stored address stays that of the first visit.
                Array.Resize(ArrCrawlerAgentRecordData, ArrCrawlerAgentRecordData.Length + 1)
                ArrCrawlerAgentRecordData(ArrCrawlerAgentRecordData.Length - 1) = New CrawlerAgentRecordCrawlerAgentRecordData
                ArrCrawlerAgentRecordData(ArrCrawlerAgentRecordData.Length - 1).AgentName = m_RawAgent_Data
                ArrCrawlerAgentRecordData(ArrCrawlerAgentRecordData.Length - 1).Source_IPAddress = m_Source_IPAddress
                '-------------------------------
                __CrawlerAgentRecord.CrawlerAgentRecordData = ArrCrawlerAgentRecordData
                '-------------------------------
                Dim [serialize] As XmlSerializer = Nothing
                ' The file is overwritten below, so the serializer must write the complete
                ' list back.
                [serialize] = New XmlSerializer(GetType(CrawlerAgentRecord))
                '-------------------------------
                Dim buffer As New MemoryStream()
                ' The XML is built in memory and written with WriteAllBytes only after Serialize
                ' completes, so a serialization failure leaves the file untouched.
                writer = New StreamWriter(buffer)
                [serialize].Serialize(writer, __CrawlerAgentRecord)
                writer.Flush()
                File.WriteAllBytes(m_DataLocation, buffer.ToArray())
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
            End If
            '-----------------------
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader = Nothing
            End If
            '-----------------------

        Catch ex As Exception
            ' Both streams are released before logging, and the exception is not rethrown, so the
            ' thread ends quietly and the lock is still freed in Finally.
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
            HKB_Capture_Crawler_Update_CrawlerAgent_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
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
    ''' Appends a single entry to the text log: the date and time, the message, and then the
    ''' bracketed stack trace on a new line. The log file is created if absent. Any exception while
    ''' logging is swallowed.
    ''' </summary>
    Private Sub HKB_Capture_Crawler_Update_CrawlerAgent_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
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
