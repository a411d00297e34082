' Appends an entry to an XML journal on each call. The entry holds the encoded raw request data,
' agent name, source address, country, type, notes, and the date and time of writing. The public
' method copies these values into a new instance and starts a background thread on it. Under a
' lock shared by all instances of the class, the thread loads the whole journal, appends one
' record at the end, and writes the whole journal back through an in-memory buffer. Failures are
' logged to a text file and not passed to the caller.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Threading

Imports HKB_Project.Rampart

Namespace HKB_Project

Public Class HKB_Capture_Crawler_Update_Rampart_Journal_Proc

    ''' <summary>
    ''' Shared by every instance, so concurrent calls append one at a time and none writes back a
    ''' journal that lacks another call's record.
    ''' </summary>
    Private Shared ReadOnly m_FileLock As New Object
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    '==============================
    '==============================
    Private m_Raw_Data_Encoded As String
    Private m_BrowserAgent_Name As String
    Private m_Source_IPAddress As String
    Private m_Country As String
    Private m_Type As String
    Private m_Notes As String

    '==========================================
    Public Sub update_RampartJournal(ByVal p_Raw_Data_Encoded As String, ByVal p_BrowserAgent_Name As String, ByVal p_Source_IPAddress As String, ByVal p_Country As String, ByVal p_Type As String, ByVal p_Notes As String)

        ' A fresh instance per call gives each worker thread its own copy of the values,
        ' unaffected by later calls.
        Dim HKB_Capture_Crawler_Update_Rampart_Journal_Proc As New HKB_Capture_Crawler_Update_Rampart_Journal_Proc
        ' Paths are mapped here on the calling thread, which has the current HttpContext; the
        ' worker only reads the stored strings.
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        '==========================================
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_Raw_Data_Encoded = p_Raw_Data_Encoded
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_BrowserAgent_Name = p_BrowserAgent_Name
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_Source_IPAddress = p_Source_IPAddress
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_Country = p_Country
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_Type = p_Type
        HKB_Capture_Crawler_Update_Rampart_Journal_Proc.m_Notes = p_Notes
        '==========================================
        Dim workerThread As New Thread(AddressOf HKB_Capture_Crawler_Update_Rampart_Journal_Proc.update_RampartJournal_ThreadProc)
        workerThread.Name = "update_Rampart_Journal"
        ' The caller returns immediately with no result. As a background thread, it does not keep
        ' the process alive, so a pending write can be lost at shutdown.
        workerThread.IsBackground = True
        workerThread.Start()
    End Sub
    '------------------
    Private Sub update_RampartJournal_ThreadProc()

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim lockTaken As Boolean = False
        Try

            ' lockTaken turns True only once the lock is held, and Finally checks it before
            ' calling Monitor.Exit.
            Monitor.Enter(m_FileLock, lockTaken)
            '==========================================
            Dim m_Date As String = Date.Now.ToString("yyyy-MM-dd")
            Dim m_Time As String = Date.Now.ToString("HH:mm:ss")
            '-------------------------------
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(RampartJournal))

            ' The handlers read the event data and do nothing else, so elements or attributes that
            ' the journal types do not map are passed over.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' Closed below before the same file is rewritten.
            reader = New StreamReader(m_DataLocation)
            Dim m_RampartJournal As RampartJournal = Nothing
            m_RampartJournal = New RampartJournal()
            m_RampartJournal = DirectCast(serializer.Deserialize(reader), RampartJournal)
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            '------------------------
            Dim aVersion As String = m_RampartJournal.Version
            Dim aRampartRecord() As RampartJournalRampartRecord = Nothing
            Dim myCount As Integer
            '-------------------------------
            aRampartRecord = m_RampartJournal.RampartRecord
            ' A journal with no records yields Nothing, which counts as 0 here. Array.Resize on
            ' Nothing creates a new one-element array, so the first record lands at index 0.
            myCount = If(aRampartRecord Is Nothing, 0, aRampartRecord.Length)
            '------------------
            Array.Resize(aRampartRecord, myCount + 1)
            '----------------
            Dim m_MyCount As Integer = aRampartRecord.GetLength(0)
            '----------------
            aRampartRecord(myCount) = New RampartJournalRampartRecord
            ' myCount holds the old length, which after the resize is exactly the last index. For
            ' example, 12 stored records give a 13-element array, and the new record is filled at
            ' index 12.
            aRampartRecord(myCount).AgentName = m_BrowserAgent_Name
            aRampartRecord(myCount).Raw_Data_Encoded = m_Raw_Data_Encoded
            aRampartRecord(myCount).Source_IPAddress = m_Source_IPAddress
            aRampartRecord(myCount).Country = m_Country
            aRampartRecord(myCount).Type = m_Type
            aRampartRecord(myCount).Notes = m_Notes
            aRampartRecord(myCount).Date = m_Date
            aRampartRecord(myCount).Time = m_Time
            '-------------------------------
            m_RampartJournal.RampartRecord = aRampartRecord
            '===========
            Dim [serialize] As XmlSerializer = Nothing
            ' The file is rewritten below, so the full journal is serialized back on every
            ' call.
            [serialize] = New XmlSerializer(GetType(RampartJournal))
            '-------------------------------
            AddHandler [serialize].UnknownNode, AddressOf serializer_UnknownNode
            AddHandler [serialize].UnknownAttribute, AddressOf serializer_UnknownAttribute
            '-------------------------------
            Dim m_Buffer As New MemoryStream()
            writer = New StreamWriter(m_Buffer)
            [serialize].Serialize(writer, m_RampartJournal)
            ' Flush moves the buffered text into the MemoryStream so that ToArray returns the
            ' whole document.
            writer.Flush()
            ' WriteAllBytes creates or truncates the file and writes the full journal, so each
            ' call rewrites every stored record plus the new one.
            File.WriteAllBytes(m_DataLocation, m_Buffer.ToArray())
            '-----------------------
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
            '----------------------
        Catch ex As Exception
            ' On failure the streams are closed, and the message and stack trace are appended to
            ' the error log. The exception is not rethrown, so the thread ends normally and
            ' Finally still frees the lock.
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
            HKB_Capture_Crawler_Update_Rampart_Journal_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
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
    ''' Appends one entry to the text log, opened in append mode and created if absent: the date and
    ''' time, the message, and then the stack trace in brackets on the following line. Any exception
    ''' raised while logging is caught and dropped.
    ''' </summary>
    Private Sub HKB_Capture_Crawler_Update_Rampart_Journal_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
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
