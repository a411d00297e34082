' Appends one pay-per-click landing record to an XML journal file on a background thread. The
' public method runs on the request thread and copies request-bound values into a fresh instance:
' the mapped file paths, the decoded referrer and the client address. It then starts a thread on
' that instance's private procedure. That procedure holds a lock shared by all instances while it
' deserializes the whole journal, grows its record array by one, fills the new last slot and
' serializes the document back over the file. Any exception is appended with its stack trace to a
' text log.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports System.Xml.Serialization

Namespace AlmeLia
Public Class IXROZA_Capture_Update_PayPerClick_Journal_Proc
    ''' <summary>
    ''' Shared by every instance, so only one thread at a time reads and rewrites the journal;
    ''' without it, two concurrent clicks could both read the old file, and the later write would
    ''' drop the other's record.
    ''' </summary>
    Private Shared ReadOnly m_Journal_Lock As New Object

    ''' <summary>
    ''' These fields are filled on a new instance before its thread starts, and the thread reads
    ''' only them, never HttpContext.
    ''' </summary>
    Private m_PayPerClick_Path As String
    Private m_ErrorLog_Path As String
    Private m_SearchEngine_Brand As String
    Private m_Raw_URLData As String
    Private m_Landing_Page As String
    Private m_Campaign As String
    Private m_QS_Name As String
    Private m_QS_Value As String
    Private m_Source_IPAddress As String

    Public Sub update_PayPerClick_Journal_XML(ByVal p_SearchEngine_Brand As String, ByVal p_Raw_URLData As String, ByVal p_Landing_Page As String, ByVal p_Campaign As String, ByVal p_QS_Name As String, ByVal p_QS_Value As String)
        Dim t As Thread
        ' A new instance is used instead of Me, so each thread owns its own copy of the fields and
        ' concurrent calls cannot overwrite each other's values.
        Dim a_IXROZA_Capture_Update_PayPerClick_Journal_Proc As New IXROZA_Capture_Update_PayPerClick_Journal_Proc

        ' HttpContext.Current exists only on the request thread, so the paths and the client
        ' address must be resolved here, before the thread starts.
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_PayPerClick_Path = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_ErrorLog_Path = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/ixroza_Capture_Class.txt")

        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_SearchEngine_Brand = p_SearchEngine_Brand
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_Raw_URLData = System.Web.HttpUtility.UrlDecode(p_Raw_URLData)
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_Landing_Page = p_Landing_Page
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_Campaign = p_Campaign

        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_QS_Name = p_QS_Name
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_QS_Value = p_QS_Value
        a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.m_Source_IPAddress = System.Web.HttpContext.Current.Request.UserHostAddress

        t = New Thread(New ThreadStart(AddressOf a_IXROZA_Capture_Update_PayPerClick_Journal_Proc.update_PayPerClick_Journal_XML_ThreadProc))
        t.Name = "update_PayPerClick_Journal_XML"
        ' A background thread does not keep the process alive; this method returns at once without
        ' waiting for the write to finish.
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub update_PayPerClick_Journal_XML_ThreadProc()
        Dim xStreamReader As StreamReader = Nothing
        Dim lockTaken As Boolean = False
        Dim xStreamWriter As StreamWriter = Nothing
        Try
            ' The overload sets lockTaken only once the lock is really acquired, so the Finally
            ' block releases it only in that case.
            Monitor.Enter(m_Journal_Lock, lockTaken)
            'The thread procedure has access to the calling object!
            ' 1. Read the XML into an object
            ' 2. Size the Record Node
            ' 3. Add New Node
            ' 4. Serialize back to XML
            Dim xSerializer As XmlSerializer = Nothing
            xSerializer = New XmlSerializer(GetType(HKB_PayPerClick))

            'EVENT HANDLERS USED FOR DEBUG PURPOSES
            AddHandler xSerializer.UnknownNode, AddressOf serializer_UnknownNode
            ' The handlers only copy the event data into locals, so unknown nodes and attributes
            ' do not stop deserialization.
            AddHandler xSerializer.UnknownAttribute, AddressOf serializer_UnknownAttribute
            '---------------------------------------

            xStreamReader = New StreamReader(m_PayPerClick_Path)

            Dim HKB_PayPerClick As New HKB_PayPerClick
            ' The whole journal is read into memory; if the file is missing or malformed, the
            ' exception goes to the error log and nothing is written.
            HKB_PayPerClick = DirectCast(xSerializer.Deserialize(xStreamReader), HKB_PayPerClick)

            ' The reader is closed before the writer opens the same path, so the file is not still
            ' open for reading when it is overwritten.
            If Not (xStreamReader Is Nothing) Then
                xStreamReader.Close()
            End If

            Dim intArraySize As Integer = 0
            Dim intLastRecord As Integer = 0

            Dim arrayLocal_IXROZA_PayPerClick_PayPerClick_Record() As HKB_PayPerClickPayPerClick_Record = Nothing

            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record = HKB_PayPerClick.PayPerClick_Record
            ' With no records the array is Nothing and the size stays 0; Array.Resize then creates
            ' a new array, so 0 records gives length 1, and 3 records gives length 4 with the new
            ' slot at index 3.
            If arrayLocal_IXROZA_PayPerClick_PayPerClick_Record IsNot Nothing Then intArraySize = arrayLocal_IXROZA_PayPerClick_PayPerClick_Record.GetLength(0)
            Array.Resize(Of HKB_PayPerClickPayPerClick_Record)(arrayLocal_IXROZA_PayPerClick_PayPerClick_Record, intArraySize + 1)

            ' intLastRecord is the new length, so intLastRecord - 1 is the empty slot that Resize
            ' appended.
            intLastRecord = arrayLocal_IXROZA_PayPerClick_PayPerClick_Record.GetLength(0)
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1) = New HKB_PayPerClickPayPerClick_Record

            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).SearchEngine = m_SearchEngine_Brand
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).Campaign = m_Campaign
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).URL_Referrer = m_Raw_URLData
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).LandingPage = m_Landing_Page
            ' Date and time are stored as separate strings, each from its own call to Date.Now.
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).DateLanded = Date.Now.ToString("yyyy-MM-dd")
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).TimeLanded = Date.Now.ToString("HH:mm:ss")
            arrayLocal_IXROZA_PayPerClick_PayPerClick_Record(intLastRecord - 1).IPAddress = m_Source_IPAddress

            ' Resize replaces the array reference, so it must be assigned back; otherwise the new
            ' record would not be serialized.
            HKB_PayPerClick.PayPerClick_Record = arrayLocal_IXROZA_PayPerClick_PayPerClick_Record

            'END - SIZE ARRAY AND ADD NEW RECORD---------------------------------

            Dim xSerializerWrite As XmlSerializer = Nothing
            xSerializerWrite = New XmlSerializer(GetType(HKB_PayPerClick))

            ' Without the append flag, StreamWriter truncates the file, so the whole journal is
            ' rewritten from the in-memory object.
            xStreamWriter = New StreamWriter(m_PayPerClick_Path)

            xSerializerWrite.Serialize(xStreamWriter, HKB_PayPerClick)

            If (xStreamReader IsNot Nothing) Then xStreamReader.Dispose()
            If (xStreamReader IsNot Nothing) Then xStreamReader = Nothing

            If (xStreamWriter IsNot Nothing) Then xStreamWriter.Close()
            If (xStreamWriter IsNot Nothing) Then xStreamWriter.Dispose()
            If (xStreamWriter IsNot Nothing) Then xStreamWriter = Nothing

        Catch e As Exception
            If (xStreamReader IsNot Nothing) Then xStreamReader.Close()
            If (xStreamReader IsNot Nothing) Then xStreamReader.Dispose()
            If (xStreamReader IsNot Nothing) Then xStreamReader = Nothing

            If (xStreamWriter IsNot Nothing) Then xStreamWriter.Close()
            If (xStreamWriter IsNot Nothing) Then xStreamWriter.Dispose()
            If (xStreamWriter IsNot Nothing) Then xStreamWriter = Nothing
            ' Nothing is rethrown; the caller has already returned, so the log is the only trace
            ' of a failure.
            IXROZA_Capture_Update_PayPerClick_Journal_Error(Me.m_ErrorLog_Path, e.Message.ToString(), e.StackTrace.ToString())
        Finally
            If lockTaken Then Monitor.Exit(m_Journal_Lock)
        End Try
    End Sub

    'EVENT HANDLERS USED FOR DEBUG PURPOSES
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nodeType As XmlNodeType
        nodeType = e.NodeType
    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute
        attr = e.Attr
    End Sub
    '---------------------------------

    Private Sub IXROZA_Capture_Update_PayPerClick_Journal_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim xStreamWriterError As StreamWriter = Nothing
        ' Failures while writing the log are caught and ignored, so this method never throws back
        ' into the thread procedure's Catch block.
        Try
            Dim strDate As Date = Date.Now.ToString("yyyy-MM-dd")
            Dim strTime As Date = Date.Now.ToString("HH:mm:ss")
            ' The True argument appends, so each error adds an entry to the existing log instead
            ' of replacing it.
            xStreamWriterError = New StreamWriter(m_ErrorLog_Path, True)
            xStreamWriterError.WriteLine(strDate & " - " & strTime & ": " & m_ErrorMessage & vbCrLf & "[" & m_StackTrace & "]")
            xStreamWriterError.Flush()
            xStreamWriterError.Close()
        Catch ex As Exception
        Finally
            If (xStreamWriterError IsNot Nothing) Then
                xStreamWriterError.Close()
                xStreamWriterError.Dispose()
                xStreamWriterError = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
