' Counts a page view for a landing page in the bounce-rate XML file and, when the visitor's
' landing-page cookie names that same page, marks the visit done with a cookie. The public entry
' point reads the cookies on the request thread. It copies the file paths, the page and the
' HttpContext into a fresh instance, then runs the file update on a worker thread and joins it, so
' any cookie is added before the request carries on. The worker loads the whole file, raises the
' matching record's PageViews or appends a new record, and writes every record back. It does this
' while holding a lock on the BounceRateData type, which the bounce-registering class also takes,
' so their rewrites never overlap within the process. Errors go to a text log and are not
' rethrown.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.UI

Namespace HKB_Project
''' <summary>
''' Adds one page view per call to the landing page's record in BounceRate.xml. The work runs on a
''' separate thread, which the request waits for, so the cookie it may write reaches the response.
''' </summary>
Public Class HKB_Capture_Bounce_Update_PageView_Proc
    ''' <summary>
    ''' Full path of BounceRate.xml; the entry point sets it only on the instance handed to the
    ''' worker thread.
    ''' </summary>
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    Private m_LandingPage As String
    Private m_PreviousPage As String
    ''' <summary>
    ''' Request context captured on the calling thread so the worker can add the done cookie to this
    ''' request's response.
    ''' </summary>
    Private m_HttpContext As System.Web.HttpContext
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Entry point, called once per page request; p_LandingPage is matched case-insensitively
    ''' against each record's LandingPage.
    ''' </summary>
    Public Sub update_BounceCounter_PageView(ByVal p_LandingPage As String)
        Dim thread_update_Bounce As Thread

        ' A separate instance carries the state into the worker thread; the fields of the instance
        ' this method runs on stay unset.
        Dim hkb_caprt As New HKB_Project.HKB_Capture_Bounce_Update_PageView_Proc
        hkb_caprt.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
        hkb_caprt.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/CaptureBounceRateClass_Errors.txt")
        hkb_caprt.m_LandingPage = p_LandingPage
        hkb_caprt.m_HttpContext = System.Web.HttpContext.Current

        ' When hkb_brdone already reads True, the previous page becomes Nothing, which compares
        ' unequal to any non-null page, so the done cookie is not written again.
        If read_Done_Cookie() = False Then
            hkb_caprt.m_PreviousPage = read_LandingPage_Cookie()
        Else
            hkb_caprt.m_PreviousPage = Nothing
        End If

        thread_update_Bounce = New Thread(AddressOf hkb_caprt.update_BounceCounter_PageView_ThreadProc)
        thread_update_Bounce.Name = "update_BounceCounter_Pageview"
        thread_update_Bounce.IsBackground = True
        thread_update_Bounce.Start()
        ' Join blocks the request until the update ends, so the cookie is added while the response
        ' is still being built.
        thread_update_Bounce.Join()
    End Sub
    ''' <summary>
    ''' Runs on the worker thread; every exit, including the early Return, passes through Finally,
    ''' which releases the type lock.
    ''' </summary>
    Private Sub update_BounceCounter_PageView_ThreadProc()
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim writer1 As StreamWriter
        Dim b_found As Boolean
        writer1 = Nothing
        ' Same lock object as the bounce-registering worker, so read-modify-write passes on
        ' BounceRate.xml from both classes run one at a time.
        Monitor.Enter(GetType(BounceRateData))
        Try
            Dim lp, p_lp As String
            Dim page_view_count As Integer
            Dim bounce_count As Integer
            Dim idx As Integer, bounce_data_count As Integer
            Dim serializer_rd As XmlSerializer
            Dim bounce_data As BounceRateData
            Dim bounce_record() As BounceRateDataBounceRateRecord
            lp = Nothing
            page_view_count = 0
            bounce_count = 0
            bounce_data_count = 0
            idx = 0
            b_found = True
            serializer_rd = Nothing
            serializer_rd = New XmlSerializer(GetType(BounceRateData))
            AddHandler serializer_rd.UnknownNode, _
                 New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer_rd.UnknownAttribute, _
                 New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New StreamReader(m_DataLocation)
            bounce_data = Nothing
            bounce_data = New BounceRateData()
            ' The whole file is loaded into memory; a missing or malformed file throws here and
            ' ends in the Catch with nothing written.
            bounce_data = CType(serializer_rd.Deserialize(reader), BounceRateData)
            If Not reader Is Nothing Then
                ' Closed before the writer below opens the same path for output.
                reader.Close()
            End If

            bounce_record = Nothing
            bounce_record = bounce_data.BounceRateRecord
            ' Treats a missing record array as empty, so the loop is skipped and the first record
            ' is appended.
            If bounce_record Is Nothing Then bounce_record = New BounceRateDataBounceRateRecord() {}
            bounce_data_count = bounce_record.GetLength(0)

            ''Find out if the Page Exists
            For idx = 0 To bounce_data_count - 1
                lp = bounce_record(idx).LandingPage
                ' Counters are converted with CInt, so a non-numeric value throws and the file is
                ' left as it was.
                page_view_count = CInt(bounce_record(idx).PageViews)
                bounce_count = CInt(bounce_record(idx).BounceCount)
                If (0 = String.Compare(Me.m_LandingPage, lp, True)) Then
                    b_found = False
                    'Increase the PageView Counter
                    page_view_count += 1
                    bounce_record(idx).PageViews = CStr(page_view_count)
                    ' Case-sensitive comparison with the page taken from the hkb_brlp cookie; a
                    ' visitor whose remembered landing page is this page gets hkb_brdone set to
                    ' True.
                    If (0 = String.Compare(m_PreviousPage, lp)) Then
                        write_Done_Cookie(m_HttpContext, True)

                    End If
                    bounce_data.BounceRateRecord = bounce_record

                    Dim serializer_wt As XmlSerializer
                    serializer_wt = Nothing
                    serializer_wt = New XmlSerializer(GetType(BounceRateData))
                    AddHandler serializer_wt.UnknownNode, _
                         New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                    AddHandler serializer_wt.UnknownAttribute, _
                         New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

                    ' Opening the writer truncates the file, and Serialize then rewrites every
                    ' record, not just the changed one.
                    writer = New StreamWriter(m_DataLocation)
                    serializer_wt.Serialize(writer, bounce_data)
                    If Not writer Is Nothing Then
                        writer.Close()
                    End If

                    If Not writer Is Nothing Then
                        writer.Dispose()
                    End If
                    If Not writer Is Nothing Then
                        writer = Nothing
                    End If
                    ' Only the first matching record is updated; Return skips the append branch,
                    ' and Finally still releases the lock.
                    Return
                Else
                    b_found = True
                End If
            Next idx

            ' Reached only when no record matched. b_found keeps its initial True when the file
            ' holds no records, so an empty file gets its first entry.
            If (b_found = True) Then
                'Add the LandingPage and Set the Bounce Count
                Dim ltemp() As BounceRateDataBounceRateRecord = Nothing
                Dim l_len As Integer = 0
                Dim idx2 As Integer = bounce_data_count - 1
                ltemp = bounce_record
                l_len = bounce_data_count
                ' Grows the array by one. Example: 3 records become 4, and the new record at index
                ' 3 starts with PageViews 1 and zero landing and bounce counts.
                Array.Resize(ltemp, ltemp.Length + 1)
                ltemp(ltemp.Length - 1) = New BounceRateDataBounceRateRecord
                ltemp(ltemp.Length - 1).LandingPage = m_LandingPage
                ltemp(ltemp.Length - 1).LandingCount = 0
                ltemp(ltemp.Length - 1).BounceCount = 0
                ltemp(ltemp.Length - 1).PageViews = 1
                bounce_record = ltemp

                If (0 = String.Compare(m_PreviousPage, lp)) Then
                    write_Done_Cookie(m_HttpContext, True)

                End If

                bounce_data.BounceRateRecord = bounce_record

                Dim serializer_wt As XmlSerializer
                serializer_wt = Nothing
                serializer_wt = New XmlSerializer(GetType(BounceRateData))
                AddHandler serializer_wt.UnknownNode, _
                     New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
                AddHandler serializer_wt.UnknownAttribute, _
                     New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

                writer1 = New StreamWriter(m_DataLocation)
                serializer_wt.Serialize(writer1, bounce_data)

                If Not writer1 Is Nothing Then
                    writer1.Close()
                End If

                If Not writer1 Is Nothing Then
                    writer1.Dispose()
                End If
                If Not writer1 Is Nothing Then
                    writer1 = Nothing
                End If

            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If

        Catch exception As Exception
            ' Any failure closes whatever streams are open and logs the message and stack trace;
            ' nothing is rethrown, so the page request continues.
            If Not reader Is Nothing Then
                reader.Close()
            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If


            If Not writer Is Nothing Then
                writer.Close()
            End If

            If Not writer Is Nothing Then
                writer.Dispose()
            End If
            If Not writer Is Nothing Then
                writer = Nothing
            End If

            If Not writer1 Is Nothing Then
                writer1.Close()
            End If

            If Not writer1 Is Nothing Then
                writer1.Dispose()
            End If
            If Not writer1 Is Nothing Then
                writer1 = Nothing
            End If

            HKB_Capture_Bounce_Update_Pageview_Record_Error(m_ErrorLog_Path, exception.Message.ToString, _
                                                                exception.StackTrace.ToString)
        Finally
        Monitor.Exit(GetType(BounceRateData))
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the browser supports cookies and hkb_brdone holds a value CBool reads
    ''' as True; a value CBool cannot convert is logged and gives False.
    ''' </summary>
    Private Function read_Done_Cookie() As Boolean

        Dim rValue As Boolean = False
        Try
            If (HttpContext.Current.Request.Browser.Cookies) Then
                'Do Exist a Bounce Cookie
                If Not HttpContext.Current.Request.Cookies("hkb_brdone") Is Nothing Then
                    rValue = CBool(HttpContext.Current.Request.Cookies("hkb_brdone").Value)
                End If

            End If
        Catch exception As Exception
            HKB_Capture_Bounce_Update_Pageview_Record_Error(m_ErrorLog_Path, _
                                                           exception.Message.ToString, _
                                                           exception.StackTrace.ToString)
        End Try


        Return (rValue)

    End Function

    ''' <summary>
    ''' Takes the context as a parameter because it is called from the worker thread; the cookie
    ''' holds CStr(m_Finished), so True is stored as "True", and it expires one day after the
    ''' current local time.
    ''' </summary>
    Private Sub write_Done_Cookie(ByVal m_HttpContext As System.Web.HttpContext, ByVal m_Finished As Boolean)

        Try
            Dim myCookie As New HttpCookie("hkb_brdone")
            With myCookie
                .Value = CStr(m_Finished)
                .Expires = DateTime.Now.AddDays(1.0#)
            End With

            m_HttpContext.Response.Cookies.Add(myCookie)
        Catch exception As Exception

            HKB_Capture_Bounce_Update_Pageview_Record_Error(m_ErrorLog_Path, exception.Message.ToString, _
                                                          exception.StackTrace.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the hkb_brlp cookie's text, or Nothing when cookies are unsupported, the cookie is
    ''' absent, or reading it fails.
    ''' </summary>
    Public Function read_LandingPage_Cookie() As String

        Dim rValue As String = Nothing
        Try
            If (HttpContext.Current.Request.Browser.Cookies) Then
                'Do Exist a Bounce Cookie
                If Not HttpContext.Current.Request.Cookies("hkb_brlp") Is Nothing Then
                    rValue = CStr(HttpContext.Current.Request.Cookies("hkb_brlp").Value)
                End If

            End If
        Catch exception As Exception
            HKB_Capture_Bounce_Update_Pageview_Record_Error(m_ErrorLog_Path, _
                                                           exception.Message.ToString, _
                                                           exception.StackTrace.ToString)
        End Try


        Return (rValue)

    End Function

    ''' <summary>
    ''' Only reads the node type, so an unexpected element is skipped and deserialization goes on.
    ''' </summary>
    Protected Sub serializer_UnknownNode _
    (ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim nodeType As XmlNodeType

        nodeType = e.NodeType

    End Sub

    ''' <summary>
    ''' Only reads the attribute, so an unexpected attribute is skipped and deserialization goes on.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute _
    (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr

    End Sub

    ''' <summary>
    ''' Appends one entry: the date, the time and the message, then the stack trace in brackets on
    ''' the next line. A failure to write the log is swallowed, so logging never throws into its
    ''' caller.
    ''' </summary>
    Private Sub HKB_Capture_Bounce_Update_Pageview_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim file_out As StreamWriter = Nothing
        Try
            Dim date_str As Date
            Dim time_str As Date

            Try

                ' The formatted strings are turned back into Date values, which the &
                ' concatenation below turns into text again.
                date_str = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
                time_str = CDate(DateTime.Now.ToString("HH:mm:ss"))

                file_out = New StreamWriter(m_ErrorLog_Path, True)

                file_out.WriteLine((date_str) & " - " & (time_str) & ": " & m_ErrorMessage & vbCrLf & "[" & m_StackTrace & "]")
                file_out.Flush()
                file_out.Close()
                Return

            Catch exception As Exception
                'Can't do anything about this error, so tossing the error 
            End Try
        Finally
            ' Also runs after the early Return, and closes the writer when the write failed
            ' part-way.
            If Not file_out Is Nothing Then
                file_out.Close()
                file_out.Dispose()
                file_out = Nothing
            End If
        End Try
    End Sub


End Class
End Namespace
