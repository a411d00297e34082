' Builds per-bot statistics from the bot summary XML in App_Data. get_Report_Count returns how
' many bot entries the file holds, and the caller uses that number to size the array passed to
' create_Crawler_Statistics_Report. That method reads the file again and copies each bot's name,
' versions, help link, total and frequency into the same index of the array. It then rebuilds the
' bot's visit list so that visits with the same normalised landing page and raw data merge into
' one entry with a running page count. Both methods reopen and deserialise the file on every call.
Imports Microsoft.VisualBasic
Imports System
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Xml.Serialization
Imports System.Web

Namespace HKB_Project
Public Class HKB_Crawler_Report_Statistics_All

    '============================================================================================================================
    ' Extended SearchBot Statistics Reporting
    '============================================================================================================================

    Public Function get_Report_Count()

        Dim treader As StreamReader = Nothing
        Dim m_Count As Integer = 0

        Try
            ' No return type is declared, so the count comes back as Object. It is set to 0 if the
            ' file cannot be read or parsed.
            Dim xmlFile As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")

            Dim serializer As New XmlSerializer(GetType(SearchBot_Record_Data))
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            treader = New StreamReader(xmlFile)
            Dim Crawler_Data_Combined As New SearchBot_Record_Data

            Crawler_Data_Combined = CType(serializer.Deserialize(treader), SearchBot_Record_Data)
            If treader IsNot Nothing Then treader.Close()

            ' One per bot entry. create_Crawler_Statistics_Report writes crls(i) for each entry,
            ' so this is the smallest array size it can fill.
            m_Count = Crawler_Data_Combined.Searchbot_Record.Length

            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing

        Catch ex As Exception
            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing
            m_Count = 0
        End Try

        Return m_Count
    End Function

    ''' <summary>
    ''' Returns 0 once every bot entry has been copied and 1 on any exception, such as crls holding
    ''' fewer slots than the file has bot entries. Entries filled before the exception stay in crls.
    ''' </summary>
    Public Function create_Crawler_Statistics_Report(ByRef crls() As structure_CrawlerStatisitcs,
                                                     ByVal m_Count As Integer) As Integer

        Dim treader As StreamReader = Nothing
        Dim Rtn = 2

        Try
            Dim xmlFile As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")

            Dim serializer As New XmlSerializer(GetType(SearchBot_Record_Data))
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            treader = New StreamReader(xmlFile)
            Dim Crawler_Data_Combined As New SearchBot_Record_Data

            Crawler_Data_Combined = CType(serializer.Deserialize(treader), SearchBot_Record_Data)
            If treader IsNot Nothing Then treader.Close()

            Dim SearchBot_Data_Records() As SearchBot_Record_DataSearchbot_Record = Nothing
            SearchBot_Data_Records = Crawler_Data_Combined.Searchbot_Record
            Dim RecordCount As Integer = SearchBot_Data_Records.Length

            '================================================================================================================================
            Dim VisitData() As SearchBot_Record_DataSearchbot_RecordBot_VisitData
            Dim VisitData_Index As Integer = 0
            Dim VisitData_Index_Array() As structure_CrawlerStatisitcs_VisitData




            For i As Integer = 0 To RecordCount - 1 Step 1

                ' Slots are indexed by record position, so crls(i) always describes the i-th bot
                ' entry in the file.
                crls(i) = New structure_CrawlerStatisitcs
                crls(i).Bot_Name = SearchBot_Data_Records(i).Bot_Name
                crls(i).Bot_NameVersion = SearchBot_Data_Records(i).Bot_NameVersion
                crls(i).Bot_Version = SearchBot_Data_Records(i).Bot_Version
                crls(i).Bot_HelpUrl = SearchBot_Data_Records(i).Bot_HelpUrl
                crls(i).Bot_TotalCount = SearchBot_Data_Records(i).TotalCount
                crls(i).Bot_Frequency = SearchBot_Data_Records(i).Frequency
                VisitData = SearchBot_Data_Records(i).Bot_VisitData
                ' VisitData_Index is the bot's visit count, N. The ReDim that follows gives N + 1
                ' slots, but the search scans only indexes 0 to N - 1. A visit that merges leaves
                ' its own slot m unset, so the finished array can have unset slots and always has
                ' one at index N.
                VisitData_Index = VisitData.GetLength(0)

                '================================================================================================================================
                ReDim VisitData_Index_Array(VisitData_Index)
                '================================================================================================================================

                '================================================================================================================================
                For m As Integer = 0 To VisitData_Index - 1 Step 1
                    Dim s As String = Nothing
                    Dim qPos As Integer = VisitData(m).Landing_Page.IndexOf("?")

                    If qPos > 0 Then s = VisitData(m).Landing_Page.Substring(0, qPos).ToLower _
                    Else s = VisitData(m).Landing_Page.ToLower

                    s = Text.RegularExpressions.Regex.Replace(s, "http://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    s = Text.RegularExpressions.Regex.Replace(s, "https://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    Dim index As Integer = s.IndexOf("/")
                    If index > 1 Then s = s.Substring(index)

                    Dim j As Integer
                    ' Searches the earlier entries for one with the same normalised page and raw
                    ' data, comparing both without regard to case. Both comparisons are evaluated
                    ' because And does not short-circuit. On a match, the count rises by one and
                    ' the entry takes this visit's raw data, address, date and time, so it
                    ' describes the latest matching visit in file order.
                    For j = 0 To VisitData_Index_Array.GetUpperBound(0) - 1 Step 1

                        If (0 = String.Compare(VisitData_Index_Array(j).LandingPage, s, True) And
                            0 = String.Compare(VisitData_Index_Array(j).RawData, VisitData(m).RawData, True)) Then


                            VisitData_Index_Array(j).PageCount += 1
                            VisitData_Index_Array(j).RawData = VisitData(m).RawData
                            VisitData_Index_Array(j).SourceIPAddress = VisitData(m).Source_IPAddress
                            VisitData_Index_Array(j).VisitDate = VisitData(m).Visit_Date
                            VisitData_Index_Array(j).VisitTime = VisitData(m).Visit_Time

                            Exit For

                        End If
                    Next

                    ' A visit that matched no entry above is a new entry, in its own slot.
                    If j > VisitData_Index_Array.GetUpperBound(0) - 1 Then

                            ' Exit For leaves j at the matching index, which is at most N - 1,
                            ' while a full scan leaves j at N. Example with N = 3: a match at j =
                            ' 1 skips this block, but no match ends with j = 3, which is greater
                            ' than 2, so slot m is filled with the visit's own PageCount.
                            VisitData_Index_Array(m) = New structure_CrawlerStatisitcs_VisitData()
                            VisitData_Index_Array(m).LandingPage = s
                            VisitData_Index_Array(m).PageCount = VisitData(m).PageCount
                            VisitData_Index_Array(m).RawData = VisitData(m).RawData
                            VisitData_Index_Array(m).SourceIPAddress = VisitData(m).Source_IPAddress
                            VisitData_Index_Array(m).VisitDate = VisitData(m).Visit_Date
                            VisitData_Index_Array(m).VisitTime = VisitData(m).Visit_Time

                    End If

                Next
                ' Assigned once every visit has been handled. VisitData_Index_Array is
                ' re-dimensioned for each bot, so no entries carry over from one bot to the next.
                crls(i).Bot_VisitData = VisitData_Index_Array
            Next

            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing

            ' Reached only if every bot entry was processed without an exception.
            Rtn = 0
        Catch ex As Exception
            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing
            Rtn = 1
        End Try

        Return Rtn

    End Function

    '=============================================================================================================================
    ' EVENT HANDLERS
    '=============================================================================================================================
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlNodeEventArgs)
    End Sub
    ''' <summary>
    ''' Copies the unknown attribute into a local and does nothing further, and the UnknownNode
    ''' handler above is empty. Deserialisation therefore continues past unknown content in the
    ''' file.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub


End Class
End Namespace
