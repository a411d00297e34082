' Serves the blacklist report from CrawlerBlacklist.xml under App_Data. get_Report_Count gives the
' number of records, and create_Rampart_Blacklist_Report copies five fields of each record into an
' array the caller provides. Every call deserializes the file with a new reader and closes it on
' both the success and failure paths. Because the fill writes one slot per record, the caller's
' array needs at least as many elements as the count reports at the time of the fill. The error
' helper appends entries to the same text log file as the attack count report.
Imports System.Web
Namespace HKB_Project
Public Class HKB_Rampart_Report_Blacklist

    ''' <summary>
    ''' Returns an Object wrapping an Integer, since no return type is declared. An unreadable file,
    ''' a parse error or an absent record list all end as 0.
    ''' </summary>
    Public Function get_Report_Count()
        Dim report_Count As Integer = 0
        Dim reader As System.IO.StreamReader = Nothing
        Try
            Dim FilePath As String
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")

            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(CrawlerBlacklistData))
            AddHandler serializer.UnknownNode, New System.Xml.Serialization.XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New System.Xml.Serialization.XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            reader = New System.IO.StreamReader(FilePath)
            Dim CrawlerBlacklistDataObj As CrawlerBlacklistData = Nothing
            CrawlerBlacklistDataObj = New CrawlerBlacklistData
            CrawlerBlacklistDataObj = CType(serializer.Deserialize(reader), CrawlerBlacklistData)

            If reader IsNot Nothing Then
                reader.Close()
            End If

            Dim CrawlerBlacklistDatarecord() As CrawlerBlacklistDataCrawlerBlacklistRecord = CrawlerBlacklistDataObj.CrawlerBlacklistRecord
            ' GetLength(0) of the one-dimensional record array is its element count.
            Dim Rampartdatarecord_loop As Integer = CrawlerBlacklistDatarecord.GetLength(0)
            CrawlerBlacklistDataObj = Nothing
            report_Count = Rampartdatarecord_loop

            If reader IsNot Nothing Then
                reader.Close()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If reader IsNot Nothing Then
                reader = Nothing
            End If

        Catch ex As Exception
            If reader IsNot Nothing Then
                reader.Close()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If reader IsNot Nothing Then
                reader = Nothing
            End If
        End Try
        Return report_Count
    End Function

    ''' <summary>
    ''' Result codes: 0 after all records are copied, 1 when any step throws. How many slots are
    ''' written depends only on the file's record count.
    ''' </summary>
    Public Function create_Rampart_Blacklist_Report(ByRef rbrS() As structure_Rampart_Report_Blacklist, ByVal m_Count As Integer) As Integer
        Dim create_Rampart_Report_result As Integer = 2
        Dim reader As System.IO.StreamReader = Nothing
        Try
            Dim FilePath As String
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")

            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(CrawlerBlacklistData))
            AddHandler serializer.UnknownNode, New System.Xml.Serialization.XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New System.Xml.Serialization.XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New System.IO.StreamReader(FilePath)

            Dim CrawlerBlacklistData As CrawlerBlacklistData = Nothing
            CrawlerBlacklistData = New CrawlerBlacklistData

            CrawlerBlacklistData = CType(serializer.Deserialize(reader), CrawlerBlacklistData)


            If reader IsNot Nothing Then
                reader.Close()
            End If

            Dim CrawlerBlacklistData_Record() As CrawlerBlacklistDataCrawlerBlacklistRecord = CrawlerBlacklistData.CrawlerBlacklistRecord
            Dim CrawlerBlacklistData_Record_loop As Integer = CrawlerBlacklistData_Record.GetLength(0)
            CrawlerBlacklistData = Nothing

            For rampart_idx As Integer = 0 To CrawlerBlacklistData_Record_loop - 1

                ' Each slot receives a new structure, replacing its prior contents. An array too
                ' short for the records causes an index error caught below, which leaves the
                ' earlier slots filled and returns 1.
                rbrS(rampart_idx) = New structure_Rampart_Report_Blacklist
                rbrS(rampart_idx).m_Country = CrawlerBlacklistData_Record(rampart_idx).Country
                rbrS(rampart_idx).m_AgentName = CrawlerBlacklistData_Record(rampart_idx).AgentName
                rbrS(rampart_idx).m_Type = CrawlerBlacklistData_Record(rampart_idx).Type
                rbrS(rampart_idx).m_Notes = CrawlerBlacklistData_Record(rampart_idx).Notes
                ' The record's Source_IPAddress is stored under the structure's m_IPAddress field.
                rbrS(rampart_idx).m_IPAddress = CrawlerBlacklistData_Record(rampart_idx).Source_IPAddress

            Next

            create_Rampart_Report_result = 0

            If reader IsNot Nothing Then
                reader.Close()
            End If

            If reader IsNot Nothing Then
                reader.Dispose()
            End If

            If reader IsNot Nothing Then
                reader = Nothing
            End If
        Catch ex As Exception
            create_Rampart_Report_result = 1
            If reader IsNot Nothing Then
                reader.Close()
            End If

            If reader IsNot Nothing Then
                reader.Dispose()
            End If

            If reader IsNot Nothing Then
                reader = Nothing
            End If

        End Try
        Return create_Rampart_Report_result
    End Function

    ''' <summary>
    ''' Empty: unknown elements are passed over without notice, and deserialization continues.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)

    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr

    End Sub

    ''' <summary>
    ''' Appends one entry to the log file: date and time, the message, then the stack trace in
    ''' brackets on a new line. The file is created if it is absent.
    ''' </summary>
    Private Sub Record_HKB_Dashboard_Errors(ByVal ErrorMessage As String, ByVal StackTrace As String)
        Try
            Dim strFilePath As String = Nothing
            strFilePath = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_Rampart_Control_Errors.txt")

            Dim strLogDate As Date = DateTime.Now.ToString("yyyy-MM-dd")
            Dim strLogTime As Date = DateTime.Now.ToString("HH:mm:ss")

            Dim sw As New System.IO.StreamWriter(strFilePath, True)
            sw.WriteLine(strLogDate & " - " & strLogTime & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
            sw.Flush()
            sw.Close()
            sw = Nothing

        Catch ex As Exception
            Record_HKB_Dashboard_Errors(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub

End Class
End Namespace
