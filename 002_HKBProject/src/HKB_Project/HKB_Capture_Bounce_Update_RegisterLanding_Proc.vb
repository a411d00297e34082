' Counts landings on a page in an XML file of per-page counters, and does the file work on a
' separate thread so the request is not held up. The public method resolves the data and log paths
' from the current request, copies them and the page into a new instance, and starts a foreground
' thread on that instance. The thread takes a lock and reads the whole file. It then either raises
' the counters of the record whose page matches or appends a new record, and writes the whole file
' back. Any exception is appended to a text log, and the lock is released on every path.
Imports System
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Threading
Namespace HKB_Project
    Public Class HKB_Capture_Bounce_Update_RegisterLanding_Proc
        ''' <summary>
        ''' Filled in by the public method on a fresh instance before the thread starts; the worker
        ''' reads these fields instead of the request.
        ''' </summary>
        Private m_DataLocation As String
        Private m_ErrorLog_Path As String
        Private m_LandingPage As String
        Private m_HttpContext As HttpContext

        Public Sub New()

        End Sub

        '--------------------------------------------------------------------------------------------
        Public Sub Update_BounceCounter_RegisterLanding(ByVal p_LandingPage As String)
            Dim m_Thread As Thread
            ' A new instance, not Me, carries the state to the thread, so each call gets its own
            ' page and paths even when requests overlap.
            Dim m_ThreadStarter As New HKB_Capture_Bounce_Update_RegisterLanding_Proc
            ' Paths are resolved here on the request thread because HttpContext.Current is not set
            ' on a thread started by hand.
            m_ThreadStarter.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
            m_ThreadStarter.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/CaptureBounceRateClass_Errors.txt")
            m_ThreadStarter.m_LandingPage = p_LandingPage
            m_ThreadStarter.m_HttpContext = HttpContext.Current
            m_Thread = New Thread(AddressOf m_ThreadStarter.update_BounceCounter_RegisterLanding_ThreadProc)
            m_Thread.Name = "update_BounceCounter"
            ' A foreground thread keeps the process running until the file update finishes.
            m_Thread.IsBackground = False
            m_Thread.Start()
        End Sub
        '--------------------------------------------------------------------------------------------
        Private Sub update_BounceCounter_RegisterLanding_ThreadProc()
            Dim fileStreamReader As StreamReader = Nothing
            Dim fileStreamWriter_User As StreamWriter = Nothing
            Dim fileStreamWriter_Admin As StreamWriter = Nothing
            ' The lock on the BounceRateData Type object covers the whole read-modify-write, so
            ' two updates cannot both read the old file and lose an increment; Finally releases
            ' it, including after Exit Sub.
            Monitor.Enter(GetType(BounceRateData))
            Try
                Dim serializer As XmlSerializer = Nothing
                serializer = New XmlSerializer(GetType(BounceRateData))
                AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
                ' If the file is missing or its XML does not deserialize, the exception is raised
                ' here or in Deserialize, the file is left unchanged and the message goes to the
                ' error log.
                fileStreamReader = New StreamReader(m_DataLocation)
                Dim bounceRateRecord As New BounceRateData
                bounceRateRecord = CType(serializer.Deserialize(fileStreamReader), BounceRateData)
                ' The reader must be closed before the same path is opened for writing below.
                If fileStreamReader IsNot Nothing Then fileStreamReader.Close()


                Dim isLandingPageAccountedFor As Boolean = True
                Dim l_i As Integer = 0
                Dim l_j As Integer = 0
                Dim l_FoundIndex As Integer = Nothing
                Dim l_NewArray As BounceRateDataBounceRateRecord()
                Dim l_NewArraySize As Integer = Nothing
                Dim l_FoundIndexPosition As Integer = Nothing
                Dim l_LandingPage As String = Nothing
                Dim l_LandingCount As Integer = 0
                Dim l_BounceCount As Integer = 0
                Dim l_PageViews As Integer = 0
                Dim l_newPageDetails As Boolean = Nothing
                Dim l_BounceRateRecord As BounceRateDataBounceRateRecord()
                l_BounceRateRecord = Nothing
                ' If the file holds no records, the loop never runs and the flag keeps its initial
                ' True, so the page's first record is added.
                l_BounceRateRecord = bounceRateRecord.BounceRateRecord
                If l_BounceRateRecord Is Nothing Then l_BounceRateRecord = New BounceRateDataBounceRateRecord() {}
                l_NewArraySize = l_BounceRateRecord.Length
                For l_i = 0 To l_NewArraySize - 1
                    l_LandingPage = l_BounceRateRecord(l_i).LandingPage
                    l_LandingCount = l_BounceRateRecord(l_i).LandingCount
                    l_BounceCount = l_BounceRateRecord(l_i).BounceCount
                    l_PageViews = l_BounceRateRecord(l_i).PageViews
                    ' The match ignores case, so "/Home.aspx" and "/home.aspx" update the same
                    ' record, and the first matching record is the only one changed.
                    If 0 = String.Compare(m_LandingPage, l_LandingPage, True) Then
                        '----------------------------------------------------------------------------------------------
                        l_LandingCount = l_LandingCount + 1
                        l_PageViews = l_PageViews + 1
                        l_BounceCount = l_BounceCount + 1
                        l_BounceRateRecord(l_i).LandingCount = l_LandingCount
                        l_BounceRateRecord(l_i).BounceCount = l_BounceCount
                        l_BounceRateRecord(l_i).PageViews = l_PageViews
                        '----------------------------------------------------------------------------------------------
                        bounceRateRecord.BounceRateRecord = l_BounceRateRecord
                        Dim serializer_User As XmlSerializer = Nothing
                        serializer_User = New XmlSerializer(GetType(BounceRateData))
                        AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                        AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
                        ' A StreamWriter opened with only a path overwrites the file, so the
                        ' serialized object must hold every record and not just the changed one.
                        fileStreamWriter_User = New StreamWriter(m_DataLocation)
                        serializer_User.Serialize(fileStreamWriter_User, bounceRateRecord)
                        If fileStreamReader IsNot Nothing Then fileStreamReader.Dispose()
                        If fileStreamReader IsNot Nothing Then fileStreamReader = Nothing
                        If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User.Close()
                        If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User.Dispose()
                        If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User = Nothing
                        ' Leaving here still runs Finally, so the lock is released even though the
                        ' append below is skipped.
                        Exit Sub
                    Else
                        ' The flag stays True whether or not a record matches, so the loop only
                        ' reaches the append below when no match ended the method early.
                        isLandingPageAccountedFor = True
                    End If
                Next l_i
                If isLandingPageAccountedFor = True Then
                    l_NewArray = l_BounceRateRecord
                    l_NewArraySize = l_BounceRateRecord.GetLength(0)
                    l_FoundIndexPosition = l_i
                    ' Array.Resize copies the records into an array one longer. With 3 records,
                    ' the new one goes at index 3 and all three of its counters start at 1.
                    System.Array.Resize(l_NewArray, l_NewArray.Length + 1)
                    l_NewArray(l_NewArray.Length - 1) = New BounceRateDataBounceRateRecord
                    l_NewArray(l_NewArray.Length - 1).LandingPage = m_LandingPage
                    l_NewArray(l_NewArray.Length - 1).LandingCount = CInt(1)
                    l_NewArray(l_NewArray.Length - 1).BounceCount = CInt(1)
                    l_NewArray(l_NewArray.Length - 1).PageViews = CInt(1)

                    l_BounceRateRecord = l_NewArray
                    bounceRateRecord.BounceRateRecord = l_BounceRateRecord

                    Dim serializer_Admin As XmlSerializer = Nothing
                    serializer_Admin = New XmlSerializer(GetType(BounceRateData))
                    AddHandler serializer_Admin.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                    AddHandler serializer_Admin.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
                    fileStreamWriter_Admin = New StreamWriter(m_DataLocation)
                    serializer_Admin.Serialize(fileStreamWriter_Admin, bounceRateRecord)
                    If fileStreamReader IsNot Nothing Then fileStreamReader.Dispose()
                    If fileStreamReader IsNot Nothing Then fileStreamReader = Nothing
                    If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin.Close()
                    If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin.Dispose()
                    If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin = Nothing
                    Exit Sub
                End If
            Catch ex As Exception
                ' If an error is thrown we'll record it here
                If fileStreamReader IsNot Nothing Then fileStreamReader.Close()
                If fileStreamReader IsNot Nothing Then fileStreamReader.Dispose()
                If fileStreamReader IsNot Nothing Then fileStreamReader = Nothing
                If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User.Close()
                If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User.Dispose()
                If fileStreamWriter_User IsNot Nothing Then fileStreamWriter_User = Nothing
                If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin.Close()
                If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin.Dispose()
                If fileStreamWriter_Admin IsNot Nothing Then fileStreamWriter_Admin = Nothing
                ' The log call runs while the lock is still held, so log writes from concurrent
                ' updates do not overlap.
                Call HKB_Capture_Bounce_Update_RegisterLanding_Record_Error(m_ErrorLog_Path, ex.Message.ToString, ex.StackTrace.ToString)
            Finally
            Monitor.Exit(GetType(BounceRateData))
            End Try
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Protected Sub serializer_UnknownNode _
                    (ByVal sender As Object, ByVal e As XmlNodeEventArgs)
            ' Only reads the node type, so XML elements with no matching member are skipped and
            ' deserialization goes on.
            Dim l_NodeType As XmlNodeType = e.NodeType
        End Sub
        Protected Sub serializer_UnknownAttribute _
            (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            Dim l_AttributeType As XmlAttribute = e.Attr
        End Sub
        '-------------------------------------------------------------------------------------------------------------
        Private Sub HKB_Capture_Bounce_Update_RegisterLanding_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
            Dim l_Sw As System.IO.StreamWriter = Nothing
            Dim l_Ct_Date As Date
            Dim l_Ct_Time As Date
            Try
                ' Each part is formatted and then parsed back with CDate, so one value carries
                ' only the date and the other only the clock time.
                l_Ct_Date = CDate(Date.Now.ToString("yyyy-MM-dd"))
                l_Ct_Time = CDate(Date.Now.ToString("HH:mm:ss"))
                ' The True argument appends to the log instead of replacing it; the file is
                ' created if it does not exist.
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
