' Reports search-bot visits from the last seven days, taken from the journal XML in App_Data.
' get_Report_Count deserialises the journal and counts records dated on or after midnight seven
' days ago. create_Crawler_Statistics_Report deserialises it again, applies the same date test and
' copies each matching record into the caller's array, with the landing page reduced to a
' lower-case path. The caller sizes that array from get_Report_Count first, since the fill writes
' consecutive slots from index 0, one for each matching record.
Imports Microsoft.VisualBasic
Imports System
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Xml.Serialization
Imports System.Web

Namespace HKB_Project
Public Class HKB_Crawler_Report_Journel_7Day

    '============================================================================================================================
    ' Extended SearchBot Statistics Reporting
    '============================================================================================================================
    Public Function get_Report_Count()

        ' Declared outside the Try so the Catch can close and dispose a reader that was opened
        ' before the failure.
        Dim treader As StreamReader = Nothing
        ' No return type is declared, so this count comes back as Object. It stays 0 if the file
        ' cannot be opened or deserialised.
        Dim m_Count As Integer = 0

        Try

            Dim xmlFile As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
            Dim Process_Count As Integer = 0

            Dim serializer As New XmlSerializer(GetType(SearchBot_Journel))
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            treader = New StreamReader(xmlFile)
            Dim Crawler_Journel_Combined As New SearchBot_Journel

            Crawler_Journel_Combined = CType(serializer.Deserialize(treader), SearchBot_Journel)
            If treader IsNot Nothing Then treader.Close()

            Dim SearchBot_JournalRecord_Array() As SearchBot_JournelSearchBot_Record = Crawler_Journel_Combined.SearchBot_Record
            Dim JournelCount As Integer = SearchBot_JournalRecord_Array.GetLength(0)

            ' Formatting Now as a date string and converting it back drops the time of day,
            ' leaving midnight today. startDate is then midnight seven days earlier. Example: run
            ' on the 10th at 15:00, the window starts on the 3rd at 00:00, which covers eight
            ' calendar days including today.
            Dim toDayDate As date = Date.Now.ToString("yyyy-MM-dd")
            Dim startDate As date = DateAdd(DateInterval.Day, -7, toDayDate)

            Dim totalDays As TimeSpan = toDayDate - startDate
            Dim i As Integer = 0

            For i = 0 To JournelCount - 1
                ' The lower bound is inclusive, and there is no upper bound, so a record dated in
                ' the future also counts.
                If SearchBot_JournalRecord_Array(i).Visit_Date >= startDate Then
                    m_Count += 1
                End If

            Next

            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing

        Catch ex As Exception
            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing
        End Try

        Return m_Count
    End Function

    ''' <summary>
    ''' Returns 0 when every matching record was copied and 1 on any exception, such as crls having
    ''' fewer slots than there are matching records. Entries copied before an exception stay in
    ''' crls.
    ''' </summary>
    Public Function create_Crawler_Statistics_Report(ByRef crls() As structure_CrawlerStatisitcs_7Day,
                                                      ByVal m_Count As Integer) As Integer

        Dim treader As StreamReader = Nothing
        Dim Rtn = 2

        Try
            Dim xmlFile As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")

            Dim serializer As New XmlSerializer(GetType(SearchBot_Journel))
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)

            treader = New StreamReader(xmlFile)
            Dim Crawler_Journel_Combined As New SearchBot_Journel

            Crawler_Journel_Combined = CType(serializer.Deserialize(treader), SearchBot_Journel)
            If treader IsNot Nothing Then treader.Close()

            Dim SearchBot_Records() As SearchBot_JournelSearchBot_Record = Nothing
            SearchBot_Records = Crawler_Journel_Combined.SearchBot_Record
            Dim JournalRecord_Count As Integer = SearchBot_Records.Length

            ' The same seven-day window as in get_Report_Count. Both values are computed from the
            ' clock on each call.
            Dim toDayDate As date = Date.Now.ToString("yyyy-MM-dd")
            Dim startDate As date = DateAdd(DateInterval.Day, -7, toDayDate)

            Dim totalDays As TimeSpan = toDayDate - startDate

            Dim m_Count_7Day As Integer = 0
            Dim i As Integer = 0

            For i = 0 To JournalRecord_Count - 1
                If SearchBot_Records(i).Visit_Date >= startDate Then
                    Dim s As String = Nothing
                    Dim qPos As Integer = SearchBot_Records(i).Landing_Page.IndexOf("?")

                    If qPos > 0 Then s = SearchBot_Records(i).Landing_Page.Substring(0, qPos).ToLower _
                    Else s = SearchBot_Records(i).Landing_Page.ToLower

                    s = Text.RegularExpressions.Regex.Replace(s, "http://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    s = Text.RegularExpressions.Regex.Replace(s, "https://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    Dim index As Integer = s.IndexOf("/")
                    If index > 1 Then s = s.Substring(index)

                    ' m_Count_7Day advances only for matching records, so crls is filled from
                    ' index 0 with no gaps, in journal order.
                    crls(m_Count_7Day) = New structure_CrawlerStatisitcs_7Day()
                    crls(m_Count_7Day).BotName = SearchBot_Records(i).Bot_Name
                    crls(m_Count_7Day).BotNameVersion = SearchBot_Records(i).Bot_Name_Version
                    crls(m_Count_7Day).BotVersion = SearchBot_Records(i).Bot_Version
                    crls(m_Count_7Day).BotHelpUrl = SearchBot_Records(i).Bot_Help_Url
                    crls(m_Count_7Day).VisitDate = SearchBot_Records(i).Visit_Date
                    crls(m_Count_7Day).VisitTime = SearchBot_Records(i).Visit_Time
                    crls(m_Count_7Day).LandingPage = s
                    crls(m_Count_7Day).RawData = SearchBot_Records(i).RawData
                    crls(m_Count_7Day).SourceIPAddress = SearchBot_Records(i).Source_IPAddress

                    m_Count_7Day += 1

                End If
            Next

            If treader IsNot Nothing Then treader.Close()
            If treader IsNot Nothing Then treader.Dispose()
            If treader IsNot Nothing Then treader = Nothing

            ' Reached only if every step above finished, so 0 always means the whole journal was
            ' scanned.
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
    ''' handler above is empty. Deserialisation therefore continues past unknown XML content.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub


End Class
End Namespace
