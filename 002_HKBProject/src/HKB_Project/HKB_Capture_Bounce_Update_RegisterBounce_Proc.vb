' Lowers by one the bounce count of a previously visited landing page in the bounce-rate XML file.
' The public method copies the file paths, the page and the HttpContext into a fresh instance,
' starts a worker thread and returns at once. The worker loads the whole file, edits the first
' case-insensitive match and writes every record back. It holds the same BounceRateData type lock
' as the page-view class, so their rewrites never overlap within the process. Failures are logged
' to the shared error file and not rethrown.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.UI

Namespace HKB_Project
Public Class HKB_Capture_Bounce_Update_RegisterBounce_Proc
    Private m_DataLocation As String
    Private m_ErrorLog_Path As String
    Private m_PastLandingPage As String
    Private m_HttpContext As System.Web.HttpContext
    Public Sub New()

    End Sub

    ''' <summary>
    ''' p_PastLandingPage names the record to decrement; no cookies are read or written here.
    ''' </summary>
    Public Sub Update_BounceCounter_RegisterBounce(ByVal p_PastLandingPage As String)

        Dim thread_update_Bounce As Thread
        Dim hkb_caprt As New HKB_Project.HKB_Capture_Bounce_Update_RegisterBounce_Proc

        hkb_caprt.m_DataLocation = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
        hkb_caprt.m_ErrorLog_Path = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/CaptureBounceRateClass_Errors.txt")
        hkb_caprt.m_PastLandingPage = p_PastLandingPage
        hkb_caprt.m_HttpContext = System.Web.HttpContext.Current

        thread_update_Bounce = New Thread(AddressOf hkb_caprt.update_BounceCounter_RegisterBounce_ThreadProc)
        thread_update_Bounce.Name = "update_BounceCounter"
        ' A foreground thread with no Join: the request does not wait, and the process stays up
        ' until the decrement finishes.
        thread_update_Bounce.IsBackground = False
        thread_update_Bounce.Start()


    End Sub
    ''' <summary>
    ''' Runs on the worker thread under the shared type lock; Finally releases it on every exit.
    ''' </summary>
    Private Sub update_BounceCounter_RegisterBounce_ThreadProc()

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Monitor.Enter(GetType(BounceRateData))
        Try

            Dim lp As String
            Dim bounce_count As Integer
            Dim idx As Integer, bdc As Integer
            Dim bounce_data As BounceRateData
            Dim bounce_record() As BounceRateDataBounceRateRecord
            Dim bounce_record2() As BounceRateDataBounceRateRecord
            Dim b_done As Boolean = False
            Dim count As Integer = 0
            bounce_record2 = Nothing
            idx = 0
            bdc = 0
            bounce_count = 0
            lp = Nothing

            Dim serializer_rd As XmlSerializer

            serializer_rd = Nothing
            serializer_rd = New XmlSerializer(GetType(BounceRateData))
            AddHandler serializer_rd.UnknownNode, _
                 New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer_rd.UnknownAttribute, _
                 New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New StreamReader(m_DataLocation)

            bounce_data = Nothing
            bounce_data = New BounceRateData()
            ' Loads every record; a missing or malformed file throws here and ends in the Catch
            ' with nothing written.
            bounce_data = CType(serializer_rd.Deserialize(reader), BounceRateData)
            If Not reader Is Nothing Then
                ' Closed before the writer below opens the same path for output.
                reader.Close()
            End If
            bounce_record = Nothing
            bounce_record = bounce_data.BounceRateRecord
            ' If BounceRateRecord is Nothing, Length throws and the Catch logs it, leaving the
            ' file untouched.
            bdc = bounce_record.Length
            For idx = 0 To bdc - 1
                lp = bounce_record(idx).LandingPage
                bounce_count = CInt(bounce_record(idx).BounceCount)
                If (0 = String.Compare(lp, m_PastLandingPage, True)) Then


                    'Decriment the Past LandingPage bounce count by 1 
                    bounce_count = bounce_count - 1
                    bounce_record(idx).BounceCount = CStr(bounce_count)
                    'Save the data back to the file.
                    bounce_data.BounceRateRecord = bounce_record

                    ' Only the first matching record changes.
                    Exit For
                End If

            Next idx

            Dim serializer_wt As XmlSerializer
            serializer_wt = Nothing
            serializer_wt = New XmlSerializer(GetType(BounceRateData))
            AddHandler serializer_wt.UnknownNode, _
                 New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer_wt.UnknownAttribute, _
                 New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)


            ' The file is rewritten even when no record matched, in which case the same records
            ' are serialized back.
            writer = New StreamWriter(m_DataLocation)
            serializer_wt.Serialize(writer, bounce_data)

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


        Catch exception As Exception
            ' Catching every exception keeps it from leaving the worker thread, where an unhandled
            ' exception would end the process.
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

            HKB_Capture_Bounce_Update_RegisterBounce_Record_Error(m_ErrorLog_Path, exception.Message.ToString, _
                                                                exception.StackTrace.ToString)
        Finally
        ' Runs on every path, so the shared type lock is released even after a failure.
        Monitor.Exit(GetType(BounceRateData))
        End Try

    End Sub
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
    ''' Appends the date, the time and the message, then the bracketed stack trace, to the error
    ''' log; any failure to write is swallowed.
    ''' </summary>
    Private Sub HKB_Capture_Bounce_Update_RegisterBounce_Record_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        Dim file_out As StreamWriter = Nothing
        Try
            Dim date_str As Date
            Dim time_str As Date

            Try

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
