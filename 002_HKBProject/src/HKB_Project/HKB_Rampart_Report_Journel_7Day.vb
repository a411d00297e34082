' Reports on entries of the RampartJournal XML file dated within the last seven days.
' get_Report_Count reads the file and counts the matching records, which lets a caller size an
' array. create_Rampart_Journel_Report_7Day reads the file again and copies the same records into
' that array in file order. Both use the same cutoff, midnight of the current day minus seven
' days. Errors are swallowed: a failed count gives 0, and a failed fill returns status 1.
Imports System.IO
Imports System.Xml
Imports System.Web
Imports System.Xml.Serialization
Imports System.Web.UI
Imports HKB_Project.Rampart

Namespace HKB_Project
Public Class HKB_Rampart_Report_Journel_7Day


    ''' <summary>
    ''' Returns the count boxed as Object; it is 0 when the file is missing or cannot be
    ''' deserialized.
    ''' </summary>
    Public Function get_Report_Count() As Object

        Dim rpt_count As Integer = 0

        Dim reader As StreamReader = Nothing
        Dim protected_file As String

        Try

            'Find the Journal File and Open it
            protected_file = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(RampartJournal))
            AddHandler serializer.UnknownNode, _
             New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, _
             New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New StreamReader(protected_file)
            Dim i As Integer
            Dim today As Date
            Dim past As Date
            Dim xform_count As Integer
            Dim span As TimeSpan

            Dim xjournal As RampartJournal = Nothing
            xjournal = New RampartJournal()
            ' Deserializes the whole journal into memory before any filtering.
            xjournal = CType(serializer.Deserialize(reader), RampartJournal)
            If Not reader Is Nothing Then
                reader.Close()

            End If
            Dim jxform_data() As RampartJournalRampartRecord = xjournal.RampartRecord
            ' If RampartRecord is Nothing, GetLength throws and the Catch leaves the count at 0.
            xform_count = jxform_data.GetLength(0)

            ' The date-only string converts back to midnight today, so the time of day is dropped.
            today = DateTime.Now.ToString("yyyy-MM-dd")
            past = DateAdd(DateInterval.Day, -7, today)
            span = today - past

            For i = 0 To xform_count - 1

                ' Example: run at 15:00, the cutoff is midnight seven days earlier, so a record
                ' from six days ago counts, one from eight days ago does not, and today's and
                ' later ones do.
                If jxform_data(i).Date >= past Then
                    rpt_count += 1
                End If
            Next i

            If Not reader Is Nothing Then
                reader.Close()
            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If
        Catch ex As Exception
            ' Errors are neither logged nor rethrown; the caller only sees the count reached so
            ' far.
            If Not reader Is Nothing Then
                reader.Close()
            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If
        End Try
        Return (rpt_count)
    End Function


    ''' <summary>
    ''' rsrpt must already hold at least as many slots as there are matching records, such as the
    ''' value from get_Report_Count; slots beyond the matches are left untouched. Returns 0 on
    ''' success and 1 when reading, parsing or filling fails, including an array too small for the
    ''' matches.
    ''' </summary>
    Public Function create_Rampart_Journel_Report_7Day(ByRef rsrpt() As structure_Rampart_Report_Journel_7Day, ByVal m_Count As Integer) As Integer

        Dim iStatus As Integer = 2
        Dim reader As StreamReader = Nothing
        Dim m_File As String
        Dim rpt_count As Integer
        Try
            'Find the Journal File and Open it
            m_File = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(RampartJournal))
            AddHandler serializer.UnknownNode, _
             New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, _
             New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            reader = New StreamReader(m_File)
            Dim i As Integer
            Dim today As Date
            Dim past As Date
            Dim xform_count As Integer
            Dim span As TimeSpan


            Dim xjournal As RampartJournal = Nothing
            xjournal = New RampartJournal()
            xjournal = CType(serializer.Deserialize(reader), RampartJournal)
            If Not reader Is Nothing Then
                reader.Close()

            End If

            Dim jxform_data() As RampartJournalRampartRecord = xjournal.RampartRecord
            xform_count = jxform_data.GetLength(0)
            xjournal = Nothing


            today = DateTime.Now.ToString("yyyy-MM-dd")
            ' Same seven-day cutoff as get_Report_Count, so both methods select the same records
            ' from an unchanged file.
            past = DateAdd(DateInterval.Day, -7, today)
            span = today - past

            rpt_count = 0
            ' Fills rsrpt from index 0 upward, one new structure per matching record, in journal
            ' order.
            For i = 0 To xform_count - 1
                If jxform_data(i).Date >= past Then
                    rsrpt(rpt_count) = New structure_Rampart_Report_Journel_7Day
                    rsrpt(rpt_count).m_AgentName = jxform_data(i).AgentName
                    rsrpt(rpt_count).m_Country = jxform_data(i).Country
                    rsrpt(rpt_count).m_Date = jxform_data(i).Date
                    rsrpt(rpt_count).m_Notes = jxform_data(i).Notes
                    rsrpt(rpt_count).m_RawData_Encoded = jxform_data(i).Raw_Data_Encoded
                    rsrpt(rpt_count).m_SIPA = jxform_data(i).Source_IPAddress
                    rsrpt(rpt_count).m_Time = jxform_data(i).Time
                    rsrpt(rpt_count).m_Type = jxform_data(i).Type
                    rpt_count += 1
                End If
            Next i
            iStatus = 0

            If Not reader Is Nothing Then
                reader.Close()
            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If

        Catch ex As Exception

            ' Signals failure to the caller; rsrpt may already hold some filled slots.
            iStatus = 1

            If Not reader Is Nothing Then
                reader.Close()
            End If

            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not reader Is Nothing Then
                reader = Nothing
            End If

        End Try
        Return (iStatus)
    End Function
    ''' <summary>
    ''' Ignores unknown elements, so extra XML content does not stop deserialization.
    ''' </summary>
    Protected Sub serializer_UnknownNode _
    (ByVal sender As Object, ByVal e As XmlNodeEventArgs)

    End Sub

    ''' <summary>
    ''' Only reads the attribute, so an unexpected attribute is skipped and deserialization goes on.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute _
    (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr


    End Sub

End Class
End Namespace
