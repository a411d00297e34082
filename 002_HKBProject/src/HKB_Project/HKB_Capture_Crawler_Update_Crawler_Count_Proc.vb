' Increments a per-crawler visit counter held in an XML file. The public method copies the crawler
' name into a new instance and starts a background thread. Holding a lock shared by all instances
' of the class, the thread loads every counter and adds one to the first entry whose name matches
' case-insensitively. It then serializes the whole set back over the file. Failures go to a text
' error log and are not raised to the caller.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Threading

Namespace HKB_Project

Public Class HKB_Capture_Crawler_Update_Crawler_Count_Proc

    ''' <summary>
    ''' Without this shared lock, two concurrent increments for the same name could both read a
    ''' count of 7 and both write 8, losing a visit.
    ''' </summary>
    Private Shared ReadOnly m_FileLock As New Object
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    '==============================
    '==============================
    Private m_CompanyName As String

    '==============================
    '==============================
    Public Sub update_Crawler_Count(ByVal p_CompanyName As String)

        ' A separate instance per call keeps each worker's crawler name apart from other
        ' concurrent calls.
        Dim HKB_Capture_Crawler_Update_Crawler_Count_Proc As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
        ' Mapped on the calling thread, which has the current HttpContext; the worker only uses
        ' the resulting strings.
        HKB_Capture_Crawler_Update_Crawler_Count_Proc.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")
        HKB_Capture_Crawler_Update_Crawler_Count_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        '==========================================
        HKB_Capture_Crawler_Update_Crawler_Count_Proc.m_CompanyName = p_CompanyName
        '==========================================
        Dim workerThread As New Thread(AddressOf HKB_Capture_Crawler_Update_Crawler_Count_Proc.update_Crawler_Count_ThreadProc)
        workerThread.Name = "add_SearchBotJournal_Element"
        ' The caller returns as soon as the thread starts. A background thread does not keep the
        ' process alive, so an update still pending at shutdown can be lost.
        workerThread.IsBackground = True
        workerThread.Start()
    End Sub
    '------------------
    Private Sub update_Crawler_Count_ThreadProc()

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim lockTaken As Boolean = False
        Try

            ' The lock is released in Finally only when lockTaken shows it was acquired.
            Monitor.Enter(m_FileLock, lockTaken)
            '-------------------------------
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(SearchCrawlerData))

            ' The handlers only read the event data, so XML that the counter types do not map is
            ' passed over.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            reader = New StreamReader(m_DataLocation)
            Dim __SearchCrawlerData As SearchCrawlerData = Nothing
            __SearchCrawlerData = New SearchCrawlerData()
            __SearchCrawlerData = DirectCast(serializer.Deserialize(reader), SearchCrawlerData)
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            '------------------------
            Dim ArrSearchCrawlerData() As SearchCrawlerDataSearchCrawler = Nothing
            Dim myCount As Integer
            ArrSearchCrawlerData = __SearchCrawlerData.SearchCrawler
            myCount = ArrSearchCrawlerData.Length
            '----------------
            For n As Integer = 0 To myCount - 1
                ' Case-insensitive, so a name given as Bing matches an entry stored as bing. A
                ' stored Count of 41 becomes 42, and only the first matching entry changes because
                ' the loop exits. A name with no entry changes nothing, but the file is still
                ' rewritten below with the same content.
                If 0 = String.Compare(m_CompanyName, ArrSearchCrawlerData(n).Name, True) Then
                    ArrSearchCrawlerData(n).Count = ArrSearchCrawlerData(n).Count + 1
                    __SearchCrawlerData.SearchCrawler = ArrSearchCrawlerData
                    Exit For
                End If
            Next
            '===========
            Dim [serialize] As XmlSerializer = Nothing
            [serialize] = New XmlSerializer(GetType(SearchCrawlerData))
            '-------------------------------
            writer = New StreamWriter(m_DataLocation)
            [serialize].Serialize(writer, __SearchCrawlerData)
            '-----------------------
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader = Nothing
            End If
            '-----------------------
            If Not (writer Is Nothing) Then
                ' Close flushes the rest of the serialized XML from the writer's buffer to disk.
                writer.Close()
            End If
            If Not (writer Is Nothing) Then
                writer.Dispose()
            End If
            If Not (writer Is Nothing) Then
                writer = Nothing
            End If
            '-----------------------
            __SearchCrawlerData = Nothing

        Catch ex As Exception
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
            ' Streams are released before logging the message and stack trace. The exception stops
            ' here, so the worker ends normally.
            HKB_Capture_Crawler_Update_CrawlerCount_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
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
    ''' Appends one entry to the text log, creating the file if needed: the date and time, the
    ''' message, and then the bracketed stack trace on the next line. Exceptions while logging are
    ''' swallowed.
    ''' </summary>
    Private Sub HKB_Capture_Crawler_Update_CrawlerCount_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim writer As StreamWriter = Nothing
        Try
            Dim m_Date As String = Date.Now.ToString("yyyy-MM-dd")
            Dim m_Time As String = Date.Now.ToString("HH:mm:ss")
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
