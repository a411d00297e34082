' Reads the records in RampartRecord.xml under App_Data for a report. get_Report_Count returns how
' many records the file holds, and create_Rampart_AttackCount_Report copies each record's fields
' into a caller-supplied array. Each method deserializes the file anew with its own reader and
' closes it before returning, on success and on failure. The fill writes one slot per record, so
' the array must already have at least as many elements as get_Report_Count reports, and the file
' must not grow between the two calls. Record_HKB_Dashboard_Errors appends error entries to a text
' log.
Imports System.Web
Namespace HKB_Project
Public Class HKB_Rampart_Report_AttackCount

    ''' <summary>
    ''' No As clause, so the result comes back as an Object holding an Integer. Any failure,
    ''' including a missing file or an absent record list, yields 0, the same value as an empty
    ''' file.
    ''' </summary>
    Public Function get_Report_Count()
        Dim report_Count As Integer = 0
        Dim reader As System.IO.StreamReader = Nothing
        Try
            Dim FilePath As String
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")

            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(RampartData))
            AddHandler serializer.UnknownNode, New System.Xml.Serialization.XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New System.Xml.Serialization.XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            reader = New System.IO.StreamReader(FilePath)
            Dim RampartDataObj As RampartData = Nothing
            RampartDataObj = New RampartData
            RampartDataObj = CType(serializer.Deserialize(reader), RampartData)

            If reader IsNot Nothing Then
                reader.Close()
            End If

            Dim Rampartdatarecord() As RampartDataRampartRecord = RampartDataObj.RampartRecord
            ' For this one-dimensional array, GetLength(0) equals Length, which is the record
            ' count.
            Dim Rampartdatarecord_loop As Integer = Rampartdatarecord.GetLength(0)
            RampartDataObj = Nothing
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
    ''' Returns 0 once every record is copied and 1 if any step throws. The number of records in the
    ''' file, not any argument, decides how many slots are written.
    ''' </summary>
    Public Function create_Rampart_AttackCount_Report(ByRef rsrpt() As structure_Rampart_Report_AttackCount, ByVal m_Count As Integer) As Integer
        Dim create_Rampart_Report_result As Integer = 2
        Dim reader As System.IO.StreamReader = Nothing
        Try
            Dim FilePath As String
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")

            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(RampartData))
            AddHandler serializer.UnknownNode, New System.Xml.Serialization.XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New System.Xml.Serialization.XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New System.IO.StreamReader(FilePath)

            Dim RampartData As RampartData = Nothing
            RampartData = New RampartData

            RampartData = CType(serializer.Deserialize(reader), RampartData)


            If reader IsNot Nothing Then
                reader.Close()
            End If

            Dim RampartDATA_Record() As RampartDataRampartRecord = RampartData.RampartRecord
            Dim RampartDATA_Record_loop As Integer = RampartDATA_Record.GetLength(0)
            RampartData = Nothing

            For rampart_idx As Integer = 0 To RampartDATA_Record_loop - 1
                ' A fresh structure per slot replaces whatever the caller left there. If the array
                ' is shorter than the record list, the index error jumps to the Catch with the
                ' earlier slots already filled and the result set to 1.
                rsrpt(rampart_idx) = New structure_Rampart_Report_AttackCount
                rsrpt(rampart_idx).m_AgentName = RampartDATA_Record(rampart_idx).AgentName
                rsrpt(rampart_idx).m_SIPA = RampartDATA_Record(rampart_idx).Source_IPAddress
                rsrpt(rampart_idx).m_Country = RampartDATA_Record(rampart_idx).Country
                rsrpt(rampart_idx).m_Type = RampartDATA_Record(rampart_idx).Type
                rsrpt(rampart_idx).m_Notes = RampartDATA_Record(rampart_idx).Notes
                rsrpt(rampart_idx).m_Date = RampartDATA_Record(rampart_idx).Date
                rsrpt(rampart_idx).m_Time = RampartDATA_Record(rampart_idx).Time
                ' CInt converts Count to an Integer. A value that cannot convert throws, and the
                ' method then returns 1.
                rsrpt(rampart_idx).m_Count = CInt(RampartDATA_Record(rampart_idx).Count)
                rsrpt(rampart_idx).m_Frequency = RampartDATA_Record(rampart_idx).Frequency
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

    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)

    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr

    End Sub

    ''' <summary>
    ''' Appends one entry to a text log under the site: the date and time, the message, then the
    ''' stack trace in brackets on the next line. Opening the writer with True appends to the file
    ''' and creates it if it does not exist.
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
