Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Web

Imports System.Web.Services
Imports System.Web.Services.Protocols

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.Text.RegularExpressions

Imports HKB_Project
Namespace HKB_Project
Public Class HKB_Landings_Landings_Report
    ''' <summary>
    ''' Returns the number of journal entries dated within the last week. On any failure it returns
    ''' the number counted so far, which is 0 when the file is missing or cannot be deserialized.
    ''' </summary>
    Public Function get_Report_Website_Landings_Count() As Integer
        Dim m_Success As Integer = 2
        Dim m_Landings_RowCount As Integer = 0

        Dim m_LandingJournel_StreamReader As StreamReader = Nothing

        Try

            Dim m_LandingJournelDataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim serializer As New XmlSerializer(GetType(LandingJournelData))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute


            m_LandingJournel_StreamReader = New StreamReader(m_LandingJournelDataPath)


            Dim m_LandingJournelfileData As New LandingJournelData()
            m_LandingJournelfileData = DirectCast(serializer.Deserialize(m_LandingJournel_StreamReader), LandingJournelData)

            ' The reader is closed as soon as the data is in memory. The catch block covers
            ' failures before this point, such as XML that does not match LandingJournelData.
            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            Dim m_LandingRowCount As Integer = 0

            Dim m_elementRow() As LandingJournelDataLandingJournel
            ' Save the structure to the new variable
            m_elementRow = m_LandingJournelfileData.LandingJournel
            ' Check the length of the structure.
            m_LandingRowCount = m_elementRow.Length

            ' Formatting the current time as yyyy-MM-dd and parsing it back drops the time of day.
            ' The cutoff below is therefore midnight seven days ago, and the window covers today
            ' plus the seven full days before it.
            Dim m_toDAY As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim m_lastWeek As Date = DateAdd(DateInterval.Day, -7, m_toDAY)
            Dim m_newToDAY As TimeSpan = m_toDAY - m_lastWeek


            Dim m_Index As Integer

            For m_Index = 0 To m_LandingRowCount - 1

                ' The comparison is inclusive: an entry dated exactly at the cutoff midnight is
                ' counted, and so is any entry dated after today.
                If m_elementRow(m_Index).Date >= m_lastWeek Then
                    m_Landings_RowCount = m_Landings_RowCount + 1
                End If

            Next


            ' Finish up
            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Dispose()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader = Nothing


        Catch ex As Exception
            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Dispose()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader = Nothing

        End Try

        Return m_Landings_RowCount

    End Function

    ''' <summary>
    ''' Returns 0 after writing every qualifying entry to ljRs from index 0, or 1 if anything
    ''' throws. That includes an index outside ljRs when the array has fewer slots than the week's
    ''' entries; entries written before the failure stay in the array.
    ''' </summary>
    Public Function create_Report_Website_Landings(ByRef ljRs() As structure_Landings, p_Count As Integer, p_DomainName As String) As Integer
        Dim m_Success As Integer = 2
        Dim m_LandingJournel_StreamReader As StreamReader = Nothing

        Try

            Dim m_LandingJournelDataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim serializer As New XmlSerializer(GetType(LandingJournelData))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_LandingJournel_StreamReader = New StreamReader(m_LandingJournelDataPath)

            Dim m_LandingJournelfileData As New LandingJournelData()
            m_LandingJournelfileData = DirectCast(serializer.Deserialize(m_LandingJournel_StreamReader), LandingJournelData)

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            'Deserialize the XML DataFile Into Structure
            Dim m_LandingJournel_Index As Integer = 0
            ' Save the structure to the new variable
            Dim m_selectedRow() As LandingJournelDataLandingJournel

            m_selectedRow = m_LandingJournelfileData.LandingJournel()

            ' Check the length of the structure.
            m_LandingJournel_Index = m_selectedRow.Length

            Dim m_toDAY As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim m_lastWeek As Date = DateAdd(DateInterval.Day, -7, m_toDAY)
            Dim m_newToDAY As TimeSpan = m_toDAY - m_lastWeek

            Dim m_Count As Integer = 0


            Dim m_eclipse As String = Nothing
            Dim m_Index As Integer

            Dim m_SearchEngine As String = Nothing

            Dim m_lengthOf As Integer

            For m_Index = 0 To m_LandingJournel_Index - 1

                ' Applies the same seven-day filter as get_Report_Website_Landings_Count, which is
                ' what lets that count size ljRs. m_Count advances only for kept rows, so the
                ' output has no gaps.
                If m_selectedRow(m_Index).Date >= m_lastWeek Then

                    m_eclipse = Nothing

                    m_lengthOf = m_selectedRow(m_Index).LandingPage.IndexOf("?")

                    If m_lengthOf > 0 Then
                        m_eclipse = m_selectedRow(m_Index).LandingPage.Substring(0, m_lengthOf).ToLower() 'eclipse the url if neccssary
                    Else

                        m_eclipse = m_selectedRow(m_Index).LandingPage.ToLower()
                    End If

                    m_eclipse = System.Text.RegularExpressions.Regex.Replace(m_eclipse, "http://", String.Empty, RegexOptions.IgnoreCase)
                    m_eclipse = System.Text.RegularExpressions.Regex.Replace(m_eclipse, "https://", String.Empty, RegexOptions.IgnoreCase)

                    Dim m_IndexSlash As Integer = m_eclipse.IndexOf("/")

                    If m_IndexSlash > 1 Then
                        m_eclipse = m_eclipse.Substring(m_IndexSlash)
                    End If

                    m_SearchEngine = m_selectedRow(m_Index).SearchEngine

                    ' get rid of www. or search. in search engine
                    m_SearchEngine = System.Text.RegularExpressions.Regex.Replace(m_SearchEngine, "^www\.", String.Empty, RegexOptions.IgnoreCase)
                    m_SearchEngine = System.Text.RegularExpressions.Regex.Replace(m_SearchEngine, "^search\.", String.Empty, RegexOptions.IgnoreCase)

                    ' Preload with null values
                    ljRs(m_Count) = Nothing

                    ' Load the structure
                    ljRs(m_Count).m_LandingPage = m_eclipse
                    ljRs(m_Count).m_SearchEngine = m_SearchEngine
                    ' UrlDecode turns '+' into a space and %xx escapes into characters, so
                    ' 'red+shoes' is stored as 'red shoes'.
                    ljRs(m_Count).m_Keyword = HttpUtility.UrlDecode(m_selectedRow(m_Index).Keyword_String)
                    ljRs(m_Count).m_DateLanded = m_selectedRow(m_Index).Date
                    ljRs(m_Count).m_TimeLanded = m_selectedRow(m_Index).Time
                    ljRs(m_Count).m_LandingCount = m_selectedRow(m_Index).Count
                    ljRs(m_Count).m_PageIndex = m_selectedRow(m_Index).Index
                    ljRs(m_Count).m_SourceIPAddress = m_selectedRow(m_Index).Source_IPAddress
                    ljRs(m_Count).m_RawData.m_RawData = m_selectedRow(m_Index).Raw_Data
                    ljRs(m_Count).m_RawData.m_RawData_Eclipsed = center_eclipse_Url(m_selectedRow(m_Index).Raw_Data, 80)
                    ljRs(m_Count).m_RawData.m_RawData_Filtered = filter_RawData(m_selectedRow(m_Index).Raw_Data, m_selectedRow(m_Index).SearchEngine)

                    m_Count = m_Count + 1

                End If

            Next

            ' Finish up
            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Dispose()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader = Nothing

            m_Success = 0

        Catch ex As Exception
            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Close()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader.Dispose()

            If m_LandingJournel_StreamReader IsNot Nothing Then m_LandingJournel_StreamReader = Nothing

            m_Success = 1
        End Try

        Return m_Success

    End Function

    ''' <summary>
    ''' Returns the text before the first '?' with its case kept, or the whole input lower-cased
    ''' when there is no '?' past position 0. For example, 'Ask.com/Web?q=x' gives 'Ask.com/Web'. A
    ''' Nothing input throws at the Length read, which the calling method reports as 1.
    ''' </summary>
    Private Function center_eclipse_Url(m_Input As String, m_MaxLength As Integer) As String
        Dim m_centerEclipse As String = Nothing
        Dim m_lengthOf As Integer = m_Input.Length

        Dim m_INDEX_eclipse As String = Nothing
        Dim m_Array_eclipse As String = Nothing

        Dim m_middle As Integer = m_Input.IndexOf("?")

        If m_middle > 0 Then
            m_INDEX_eclipse = m_Input.Substring(0, m_middle)
            m_Array_eclipse = m_Input.Substring(m_middle)

        Else
            m_INDEX_eclipse = m_Input.ToLower()
        End If

        m_centerEclipse = m_INDEX_eclipse


        Return m_centerEclipse
    End Function


    ''' <summary>
    ''' Reduces a raw referrer URL to its base plus at most a search-term and an ad-target
    ''' parameter, for the engine hosts listed below. For any other engine, or when there is no
    ''' query part, only the base is returned.
    ''' </summary>
    Private Function filter_RawData(m_RawData As String, m_SearchEngine As String) As String
        Dim m_filterData As String = Nothing

        Dim m_lengthOf As Integer = m_RawData.Length

        Dim m_Base_URL As String = Nothing
        Dim m_INDEX_eclipse As String = Nothing
        ' Starts empty rather than Nothing so the Length check below works when the URL has
        ' neither '?' nor '#' to split on.
        Dim m_Array_eclipse As String = ""
        Dim m_Middle As Integer
        Dim m_poundMiddle As Integer

        Dim m_query_String As String = Nothing
        Dim m_search_query As String = Nothing
        Dim m_ad_query As String = Nothing

        m_Middle = m_RawData.IndexOf("?")
        m_poundMiddle = m_RawData.IndexOf("#")

        ' Splits at "?" when no "#" comes before it, the query ending at a "#"; otherwise at a
        ' "#" after position 0. The base is lower-cased only when neither split applies.
        If m_Middle > 0 And (m_poundMiddle = -1 Or m_poundMiddle > m_Middle) Then

            m_INDEX_eclipse = m_RawData.Substring(0, m_Middle)
            m_Array_eclipse = m_RawData.Substring(m_Middle).Split("#"c)(0)
        Else
            If m_poundMiddle > 0 Then
                m_INDEX_eclipse = m_RawData.Substring(0, m_poundMiddle)
                m_Array_eclipse = m_RawData.Substring(m_poundMiddle + 1)
            Else
                m_INDEX_eclipse = m_RawData.ToLower()
            End If
        End If

        m_Base_URL = m_INDEX_eclipse

        If m_Array_eclipse.Length > 0 Then
            ' The engine name is lower-cased only when a query part exists, so a Nothing engine
            ' name throws only in that case.
            Select Case m_SearchEngine.ToLower()
                Case "search.aol.com", "ask.com", "www.ask.com", "google.com", "www.google.com"
                    ' ParseQueryString skips a leading '?' and URL-decodes values. Get returns
                    ' Nothing for an absent parameter, which leaves that part out of the result.
                    m_search_query = System.Web.HttpUtility.ParseQueryString(m_Array_eclipse).Get("q")
                    m_ad_query = System.Web.HttpUtility.ParseQueryString(m_Array_eclipse).Get("adurl")
                Case "search.mywebsearch.com"
                    m_search_query = System.Web.HttpUtility.ParseQueryString(m_Array_eclipse).Get("searchfor")
                Case "googleads.g.doubleclick.net"
                    m_search_query = System.Web.HttpUtility.ParseQueryString(m_Array_eclipse).Get("kw0")
                    m_ad_query = System.Web.HttpUtility.ParseQueryString(m_Array_eclipse).Get("ref")
            End Select

            If m_search_query IsNot Nothing Then
                m_query_String = "?q=" & m_search_query
            End If

            If m_ad_query IsNot Nothing Then
                m_query_String = If(m_query_String Is Nothing, "?", m_query_String & "&") & "adurl=" & m_ad_query
            End If
        End If

        If m_query_String IsNot Nothing Then m_Base_URL = m_Base_URL & m_query_String

        m_filterData = m_Base_URL

        Return m_filterData
    End Function

    ''' <summary>
    ''' Deserialization goes on past elements LandingJournelData does not map, and this handler
    ''' takes no action on them.
    ''' </summary>
    Protected Sub serializer_UnknownNode(sender As Object, e As XmlNodeEventArgs)
        ' Do nothing
    End Sub

    Protected Sub serializer_UnknownAttribute(sender As Object, e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr

    End Sub

End Class
End Namespace
