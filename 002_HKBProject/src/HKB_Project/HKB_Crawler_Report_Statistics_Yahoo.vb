' Turns the crawler log App_Data/HKB/SearchBotRecord.xml into per-bot statistics for records whose
' Bot_Name contains "YAHOO" in any case. get_Report_Count reads the file and returns how many
' records match. create_Crawler_Statistics_Report reads the file again and writes those records
' into crls in file order, so crls must have at least that many elements. Landing pages are
' reduced to paths, and visits with the same path and RawData are merged into a single slot.
' Exceptions never escape: the count becomes 0 and the report returns 1.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Imports System.Web
Imports System.Web.Caching

Namespace HKB_Project


Public Class HKB_Crawler_Report_Statistics_Yahoo

    ''' <summary>
    ''' No As clause, so the Integer count is returned as Object. Any exception, including a missing
    ''' file or no current request for MapPath, yields 0.
    ''' </summary>
    Public Function get_Report_Count()

        Dim sr As StreamReader = Nothing
        Dim m_Count As Integer = 0

        Try

            Dim m_FileName As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")

            Dim serializer As New XmlSerializer(GetType(SearchBot_Record_Data))
            ' The handlers take no action, so XML unknown to SearchBot_Record_Data is skipped
            ' without stopping the read.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            sr = New StreamReader(m_FileName)
            Dim HKB_SearchBotRecord As SearchBot_Record_Data = Nothing
            HKB_SearchBotRecord = New SearchBot_Record_Data
            HKB_SearchBotRecord = serializer.Deserialize(sr)

            ' The reader is released right after Deserialize, before the count is taken.
            If Not (sr Is Nothing) Then
                sr.Close()
            End If

            '------------------------------------------------
            Dim m_SearchbotRecord() As SearchBot_Record_DataSearchbot_Record = HKB_SearchBotRecord.Searchbot_Record
            Dim m_SearchbotRecordLen As Integer = m_SearchbotRecord.GetLength(0)


            Dim P As Integer

            For P = 0 To HKB_SearchBotRecord.Searchbot_Record.Length - 1

                ' ToUpper plus Contains matches "yahoo" in any case and at any position. A record
                ' without Bot_Name throws, and the count becomes 0.
                If m_SearchbotRecord(P).Bot_Name.ToUpper.Contains("YAHOO") Then
                    m_Count = m_Count + 1
                End If


            Next P

            If Not (sr Is Nothing) Then
                sr.Close()
            End If


            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr = Nothing
            End If


            ' Clears only the local reference; the count is already fixed.
            HKB_SearchBotRecord = Nothing

        Catch ex As Exception

            ' Closes the reader when the exception came before the regular close, for example on
            ' malformed XML.
            If (Not (sr Is Nothing)) Then
                sr.Close()
            End If

            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not (sr Is Nothing) Then
                sr = Nothing
            End If
            m_Count = 0
        Finally

        End Try

        Return m_Count
    End Function

    ''' <summary>
    ''' The matching records fill crls from index 0 in file order, with no gaps for other bots. If
    ''' there are more matches than elements in crls, an index error ends the method with return
    ''' value 1.
    ''' </summary>
    Public Function create_Crawler_Statistics_Report(ByRef crls() As structure_CrawlerStatisitcs_Yahoo, ByVal m_Count As Integer) As Integer

        ' Becomes 0 once all records are processed and 1 on any exception; crls entries written
        ' before a failure stay.
        Dim retVal As Integer = 2 ' Add Fail


        Dim sr As StreamReader = Nothing


        Try


            Dim m_FileName As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")


            Dim serializer As New XmlSerializer(GetType(SearchBot_Record_Data))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            sr = New StreamReader(m_FileName)


            Dim HKB_SearchBotRecord As SearchBot_Record_Data
            HKB_SearchBotRecord = New SearchBot_Record_Data
            HKB_SearchBotRecord = serializer.Deserialize(sr)

            If Not (sr Is Nothing) Then
                sr.Close()
            End If


            Dim m_SearchbotRecord() As SearchBot_Record_DataSearchbot_Record = Nothing
            m_SearchbotRecord = HKB_SearchBotRecord.Searchbot_Record
            Dim m_SearchbotRecordLen As Integer = m_SearchbotRecord.Length

            Dim m_CounterVisitData As Integer = 0


            Dim Bot_VisitData() As SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Next free crls index, advanced only after a Yahoo record is copied.
            Dim m_Bot As Integer = 0

            Dim i As Integer

            For i = 0 To m_SearchbotRecordLen - 1
                If m_SearchbotRecord(i).Bot_Name.ToUpper.Contains("YAHOO") Then

                    crls(m_Bot) = New structure_CrawlerStatisitcs_Yahoo
                    crls(m_Bot).Bot_Name = m_SearchbotRecord(i).Bot_Name
                    crls(m_Bot).Bot_NameVersion = m_SearchbotRecord(i).Bot_NameVersion
                    crls(m_Bot).Bot_Version = m_SearchbotRecord(i).Bot_Version
                    crls(m_Bot).Bot_HelpUrl = m_SearchbotRecord(i).Bot_HelpUrl
                    crls(m_Bot).Bot_TotalCount = m_SearchbotRecord(i).TotalCount
                    crls(m_Bot).Bot_Frequency = m_SearchbotRecord(i).Frequency

                    ' A Bot_VisitData of Nothing throws on Length and returns 1. With zero visits,
                    ' the entry's Bot_VisitData stays unassigned.
                    Bot_VisitData = m_SearchbotRecord(i).Bot_VisitData

                    ' Every visit of the record is copied.
                    m_CounterVisitData = Bot_VisitData.Length
                    '----------------------
                    If m_CounterVisitData > 0 Then

                        ' With 4 visits, m_CounterVisitData is 4 and the loop reads visits 0 to 3.
                        Dim crls_VisitData(0 To m_CounterVisitData) As structure_CrawlerStatisitcs_Yahoo_VisitData

                        ' crls_VisitData is declared 0 To N, N+1 slots. m_VD never reaches slot N,
                        ' and a visit merged into an earlier slot leaves its own slot as created.
                        Dim m_VD As Integer
                        For m_VD = 0 To m_CounterVisitData - 1


                            Dim m_LandingPageName As String = Nothing

                            Dim escStartIndex As Integer
                            ' The query is cut only when "?" is past index 0, then lowercased:
                            ' "host/News/A.aspx?id=3" becomes "host/news/a.aspx".
                            escStartIndex = Bot_VisitData(m_VD).Landing_Page.IndexOf("?")
                            If escStartIndex > 0 Then
                                m_LandingPageName = Bot_VisitData(m_VD).Landing_Page.Substring(0, escStartIndex).ToLower

                            Else
                                m_LandingPageName = Bot_VisitData(m_VD).Landing_Page.ToLower
                            End If

                            ' Strips either scheme text wherever it appears, not only at the
                            ' start.
                            m_LandingPageName = Regex.Replace(m_LandingPageName, "http://", "", RegexOptions.IgnoreCase)
                            m_LandingPageName = Regex.Replace(m_LandingPageName, "https://", "", RegexOptions.IgnoreCase)


                            ' With the first "/" at index 4, "host/news/a.aspx" becomes
                            ' "/news/a.aspx". A "/" at index 0 or 1, or none at all, leaves the
                            ' name whole.
                            Dim m_Tmp As Integer = m_LandingPageName.IndexOf("/")
                            If m_Tmp > 1 Then
                                m_LandingPageName = m_LandingPageName.Substring(m_Tmp)
                            End If

                            Dim k As Integer
                            ' Looks for a slot with the same normalized page and RawData, ignoring
                            ' case, with k from 0 to N-1. For 4 visits, a scan without a match
                            ' ends at k = 4, which is above 3, so the visit is stored. An Exit For
                            ' leaves k at 0 to 3, so the store is skipped.
                            For k = 0 To crls_VisitData.GetUpperBound(0) - 1
                                If (0 = String.Compare(crls_VisitData(k).LandingPage, m_LandingPageName, True) And 0 = String.Compare(crls_VisitData(k).RawData, Bot_VisitData(m_VD).RawData, True)) Then

                                    ' Counts the merged visit as one, not as its PageCount, and
                                    ' keeps the address, date and time of the latest matching
                                    ' visit.
                                    crls_VisitData(k).PageCount = crls_VisitData(k).PageCount + 1
                                    crls_VisitData(k).RawData = Bot_VisitData(m_VD).RawData
                                    crls_VisitData(k).SourceIPAddress = Bot_VisitData(m_VD).Source_IPAddress
                                    crls_VisitData(k).VisitDate = Bot_VisitData(m_VD).Visit_Date
                                    crls_VisitData(k).VisitTime = Bot_VisitData(m_VD).Visit_Time
                                    Exit For

                                End If

                            Next k
                            ' A visit that matched no earlier slot is stored in slot m_VD with the log's own PageCount.
                            If k > crls_VisitData.GetUpperBound(0) - 1 Then
                                crls_VisitData(m_VD) = New structure_CrawlerStatisitcs_Yahoo_VisitData
                                ' Saves the normalized path, so later visits are matched against
                                ' it.
                                crls_VisitData(m_VD).LandingPage = m_LandingPageName
                                crls_VisitData(m_VD).PageCount = Bot_VisitData(m_VD).PageCount
                                crls_VisitData(m_VD).RawData = Bot_VisitData(m_VD).RawData
                                crls_VisitData(m_VD).SourceIPAddress = Bot_VisitData(m_VD).Source_IPAddress
                                crls_VisitData(m_VD).VisitDate = Bot_VisitData(m_VD).Visit_Date
                                crls_VisitData(m_VD).VisitTime = Bot_VisitData(m_VD).Visit_Time
                            End If

                        Next m_VD
                        '----------------------

                        crls(m_Bot).Bot_VisitData = crls_VisitData

                    End If
                    '----------------------

                    m_Bot = m_Bot + 1

                End If

            Next i


            If Not (sr Is Nothing) Then
                sr.Close()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr = Nothing
            End If

            ' Reached only when every record and visit was processed without an exception.
            retVal = 0
        Catch ex As Exception

            If (Not (sr Is Nothing)) Then
                sr.Close()
            End If

            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not (sr Is Nothing) Then
                sr = Nothing
            End If

            ' Reached for a missing file, malformed XML, a record lacking Bot_Name or visits, or a
            ' crls array that is too short.
            retVal = 1 ' Add Fail
        Finally

        End Try

        Return retVal
    End Function

    Protected Sub serializer_UnknownNode _
     (ByVal sender As Object, ByVal e As XmlNodeEventArgs)

    End Sub


    ''' <summary>
    ''' Reads the attribute and does nothing further, so unmapped attributes do not stop
    ''' deserialization.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute _
   (ByVal sender As Object, ByVal e As XmlAttributeEventArgs)

        Dim attr As System.Xml.XmlAttribute = e.Attr

    End Sub


End Class
End Namespace
