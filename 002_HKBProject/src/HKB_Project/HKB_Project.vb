' Builds one-day dashboard reports from two XML logs under App_Data/HKB: backlink arrivals from
' BackLink.xml and search-engine landings from LandingJournel.xml. Each class has a count method
' and a fill method. Both deserialize the whole file with XmlSerializer and keep only entries
' dated today. A caller can size an array from the count and pass it to the fill method, which
' writes rows from index 0 with no bounds check of its own. Landing pages are reduced to a
' lowercased path, and referrer or raw search URLs are cut at the query; the landings report keeps
' only the search term and ad target. Errors while reading and scanning the file are caught and
' become the return value instead of being thrown.
Option Explicit On
Imports System
Imports System.Web
Imports System.IO
Imports System.IO.Ports
Imports System.Globalization.DateTimeFormatInfo
Imports System.Text
Imports System.Web.UI
Imports System.Web.HttpRequest
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Xml.Serialization


Namespace HKB_Project
Public Class HKB_Dashboard_Report_Backlinks_1Day
    ''' <summary>
    ''' Counts backlink records whose DateLanded equals today at 00:00. On any exception, such as a
    ''' missing file, a root element that doesn't match HKB_BackLink, or BackLink_Record coming back
    ''' Nothing so GetLength throws, it returns the count reached so far, which is 0 unless the loop
    ''' itself failed.
    ''' </summary>
    Public Function get_Report_Website_Backlinks_Count() As Integer
        Dim m_Count As Integer = 0
        Dim m_Reader As System.IO.StreamReader = Nothing
        Try
            Dim m_XML_BackLinks_FilePath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")
            Dim m_Serializer__BackLinks As New XmlSerializer(GetType(HKB_BackLink))
            AddHandler m_Serializer__BackLinks.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler m_Serializer__BackLinks.UnknownAttribute, AddressOf serializer_UnknownAttribute
            m_Reader = New StreamReader(m_XML_BackLinks_FilePath)
            Dim appObj As HKB_BackLink = Nothing
            appObj = New HKB_BackLink
            appObj = CType(m_Serializer__BackLinks.Deserialize(m_Reader), HKB_BackLink)
            ' The reader is closed as soon as deserialization ends, so the file is not held open
            ' during the scan.
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If


            Dim m_BackLinkCount As Integer = 0
            Dim m_BackLink_Record() As HKB_BackLinkBackLink_Record = appObj.BackLink_Record
            m_BackLinkCount = m_BackLink_Record.GetLength(0)

            ' Formatting Now as yyyy-MM-dd and converting back drops the time of day, so m_DateTo
            ' is today at midnight and only DateLanded values equal to that midnight value are
            ' counted.
            Dim m_DateTo As Date = CType(DateTime.Now.ToString("yyyy-MM-dd"), Date)
            Dim m_DateFrom As Date = DateAdd(DateInterval.Day, -7, m_DateTo)
            Dim m_DateDifference As TimeSpan = m_DateTo - m_DateFrom

            For index As Integer = 0 To m_BackLinkCount - 1
                If m_BackLink_Record(index).DateLanded = m_DateTo Then
                    m_Count += 1
                End If
            Next

            ' The reader was already closed after deserialization; this block and the one in Catch
            ' leave it closed, disposed and cleared whichever way the method exits.
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
            appObj = Nothing

        Catch ex As Exception
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If

        End Try

        Return m_Count
    End Function
#Region "PopulateMethod"
    ''' <summary>
    ''' Fills bLs with today's backlink rows, with each landing page cut down to its path. Returns 0
    ''' when it completes and 1 on any exception.
    ''' </summary>
    Public Function create_Report_Website_Backlinks(ByRef bLs() As structure_Dashboard_Backlinks_1Day, ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer
        Dim ex_result As Integer = 2
        ' MapPath runs before the Try, so a failure here, for example with no current HttpContext,
        ' reaches the caller instead of returning 1.
        Dim m_XML_BackLinks_FilePath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")
        Dim m_Reader As System.IO.StreamReader = Nothing
        Try
            Dim m_Serializer__BackLinks As New XmlSerializer(GetType(HKB_BackLink))
            AddHandler m_Serializer__BackLinks.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler m_Serializer__BackLinks.UnknownAttribute, AddressOf serializer_UnknownAttribute
            m_Reader = New StreamReader(m_XML_BackLinks_FilePath)
            Dim appObj As HKB_BackLink
            appObj = New HKB_BackLink
            appObj = CType(m_Serializer__BackLinks.Deserialize(m_Reader), HKB_BackLink)
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If


            Dim m_BackLinkCount As Integer = 0
            Dim m_BackLink_Record() As HKB_BackLinkBackLink_Record = appObj.BackLink_Record
            m_BackLinkCount = m_BackLink_Record.GetLength(0)

            Dim m_DateTo As Date = CType(DateTime.Now.ToString("yyyy-MM-dd"), Date)
            Dim m_DateFrom As Date = DateAdd(DateInterval.Day, -7, m_DateTo)
            Dim m_DateDifference As TimeSpan = m_DateTo - m_DateFrom


            ' m_RecordCounter is the next free slot in bLs, separate from index. bLs needs a slot
            ' for every record dated today; get_Report_Website_Backlinks_Count applies the same
            ' test to the same file, so its result is that size. If the array is too small, the
            ' assignment throws, the Catch returns 1, and bLs keeps the rows already written.
            Dim m_RecordCounter As Integer = 0
            For index As Integer = 0 To m_BackLinkCount - 1
                If m_BackLink_Record(index).DateLanded = m_DateTo Then

                    Dim m_LandingPage As String = Nothing

                    ' A '?' at position 0 gives m_Start 0, so the Else branch keeps the whole
                    ' string lowercased.
                    Dim m_Start As Integer = m_BackLink_Record(index).LandingPage.IndexOf("?")
                    If m_Start > 0 Then
                        m_LandingPage = m_BackLink_Record(index).LandingPage.Substring(0, m_Start).ToLower
                    Else
                        m_LandingPage = m_BackLink_Record(index).LandingPage.ToLower
                    End If

                    ' The scheme is removed wherever it occurs in the string, not only at the
                    ' start.
                    m_LandingPage = System.Text.RegularExpressions.Regex.Replace(m_LandingPage, "http://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    m_LandingPage = System.Text.RegularExpressions.Regex.Replace(m_LandingPage, "https://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    Dim m_Start2 As Integer = m_LandingPage.IndexOf("/")
                    If m_Start2 > 1 Then
                        m_LandingPage = m_LandingPage.Substring(m_Start2)
                    End If

                    ' Each slot gets a fresh structure before its fields are set, so nothing from
                    ' what the slot held before carries over.
                    bLs(m_RecordCounter) = New structure_Dashboard_Backlinks_1Day
                    bLs(m_RecordCounter).LandingPage = m_LandingPage
                    bLs(m_RecordCounter).BackLink_Website = m_BackLink_Record(index).BackLink_Website
                    bLs(m_RecordCounter).Campaign = m_BackLink_Record(index).Campaign
                    bLs(m_RecordCounter).DateLanded = m_BackLink_Record(index).DateLanded
                    bLs(m_RecordCounter).TimeLanded = m_BackLink_Record(index).TimeLanded
                    bLs(m_RecordCounter).SourceIPADdress = m_BackLink_Record(index).IPAddress
                    bLs(m_RecordCounter).Referrer.raw_Referrer = m_BackLink_Record(index).URL_Referrer
                    ' Only the part of the referrer before its first '?' is kept for display,
                    ' beside the full raw value.
                    bLs(m_RecordCounter).Referrer.ecl_Refferer = center_eclipse_Url(m_BackLink_Record(index).URL_Referrer, 120)

                    m_RecordCounter += 1
                End If
            Next

            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
            ex_result = 0

        Catch ex As Exception
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If
            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
            ex_result = 1
        End Try


        Return ex_result
    End Function
    Private Function center_eclipse_Url(m_Input As String, ByVal m_MaxLength As Integer) As String
        Dim m_Result As String = Nothing

        Dim m_RawLength As Integer = m_Input.Length
        Dim m_LeftPortion As String = Nothing
        Dim m_RightPortion As String = Nothing

        Dim m_Start As Integer = m_Input.IndexOf("?")
        If m_Start > 0 Then
            m_LeftPortion = m_Input.Substring(0, m_Start)
            m_RightPortion = m_Input.Substring(m_Start)
        Else
            m_LeftPortion = m_Input.ToLower
        End If

        m_Result = m_LeftPortion
        Return m_Result
    End Function
    ''' <summary>
    ''' Receives each unknown element and takes no action, so such elements are simply left out of
    ''' the deserialized object.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal [sender] As [Object], ByVal e As XmlNodeEventArgs)
    End Sub 'serializer_UnknownNode

    ' Called when the Deserializer encounters an unknown attribute.
    Protected Sub serializer_UnknownAttribute(ByVal [sender] As [Object], ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub 'serializer_UnknownAttribute

#End Region

End Class
Public Class HKB_Dashboard_Report_Landings_1Day
    ''' <summary>
    ''' Counts LandingJournel entries whose Date equals today at midnight, using the same conversion
    ''' as the backlinks count. The path and serializer are set up outside the Try, so errors there
    ''' reach the caller. Errors while reading or scanning return the count reached so far.
    ''' </summary>
    Public Function get_Report_Website_Landings_Count() As Integer
        Dim ex_result As Integer = 2
        Dim m_Count As Integer = 0
        '***************************************************
        Dim m_XML_FilePath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        Dim m_Serializer As New XmlSerializer(GetType(LandingJournelData))

        ' Add an event handler for unknown nodes.
        AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)

        ' Add an event handler for unknown attributes.
        AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

        Dim reader As System.Xml.XmlTextReader = Nothing
        Try
            ' The reader is closed and set to Nothing right after deserialization, so the Catch
            ' only closes it when opening or deserializing failed.
            reader = New System.Xml.XmlTextReader(m_XML_FilePath)
            Dim appObj As LandingJournelData = New LandingJournelData
            appObj = CType(m_Serializer.Deserialize(reader), LandingJournelData)
            reader.Close()
            reader = Nothing


            Dim m_ElementsCount As Integer = 0
            Dim m_ElementArray As LandingJournelDataLandingJournel() = appObj.LandingJournel
            ' If LandingJournel comes back Nothing, Length throws and the Catch leaves the count
            ' at 0.
            m_ElementsCount = m_ElementArray.Length
            Dim m_DateFrom As Date = CType(DateTime.Now.ToString("yyyy-MM-dd"), Date)
            For index As Integer = 0 To m_ElementsCount - 1
                If m_ElementArray(index).Date = m_DateFrom Then
                    m_Count += 1
                End If
            Next

            appObj = Nothing

        Catch ex As Exception
            If Not reader Is Nothing Then
                reader.Close()
            End If
        End Try
        '***************************************************
        Return m_Count
    End Function
    ''' <summary>
    ''' ljRs needs as many slots as get_Report_Website_Landings_Count returns for the same file,
    ''' because m_RecordCount indexes it with no bounds check. An array that is too small throws
    ''' inside the Try, giving 1, and the rows written before the failure stay.
    ''' </summary>
    Public Function create_Report_Website_Landings(ByRef ljRs() As structure_Dashboard_Landings_1Day, ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer
        Dim ex_result As Integer = 2
        '***************************************************
        Dim m_XML_FilePath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        Dim m_Serializer As New XmlSerializer(GetType(LandingJournelData))

        ' Add an event handler for unknown nodes.
        AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)

        ' Add an event handler for unknown attributes.
        AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

        Dim reader As System.Xml.XmlTextReader = Nothing
        Try
            reader = New System.Xml.XmlTextReader(m_XML_FilePath)
            Dim appObj As LandingJournelData = New LandingJournelData
            appObj = CType(m_Serializer.Deserialize(reader), LandingJournelData)
            reader.Close()
            reader = Nothing


            Dim m_ElementsCount As Integer = 0
            Dim m_ElementArray As LandingJournelDataLandingJournel() = appObj.LandingJournel
            m_ElementsCount = m_ElementArray.Length
            Dim m_DateFrom As Date = CType(DateTime.Now.ToString("yyyy-MM-dd"), Date)
            Dim m_RecordCount As Integer = 0
            For index As Integer = 0 To m_ElementsCount - 1
                If m_ElementArray(index).Date = m_DateFrom Then

                    Dim m_LandingPage As String = Nothing

                    Dim m_Start As Integer = m_ElementArray(index).LandingPage.IndexOf("?")
                    If m_Start > 0 Then
                        m_LandingPage = m_ElementArray(index).LandingPage.Substring(0, m_Start).ToLower
                    Else
                        m_LandingPage = m_ElementArray(index).LandingPage.ToLower
                    End If

                    m_LandingPage = System.Text.RegularExpressions.Regex.Replace(m_LandingPage, "http://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    m_LandingPage = System.Text.RegularExpressions.Regex.Replace(m_LandingPage, "https://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    ' This is the same trimming as in the backlinks report: the scheme is removed,
                    ' then the host is dropped when a '/' follows it.
                    Dim m_Start2 As Integer = m_LandingPage.IndexOf("/")
                    If m_Start2 > 1 Then
                        m_LandingPage = m_LandingPage.Substring(m_Start2)
                    End If

                    Dim m_SearchEngine As String = m_ElementArray(index).SearchEngine
                    m_SearchEngine = System.Text.RegularExpressions.Regex.Replace(m_SearchEngine, "^www\.", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    m_SearchEngine = System.Text.RegularExpressions.Regex.Replace(m_SearchEngine, "^search\.", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    ljRs(m_RecordCount) = New structure_Dashboard_Landings_1Day
                    ljRs(m_RecordCount).m_LandingPage = m_LandingPage
                    ljRs(m_RecordCount).m_SearchEngine = m_SearchEngine
                    ' UrlDecode turns '+' into a space and %XX escapes into characters, so
                    ' 'red+shoes%21' becomes 'red shoes!'.
                    ljRs(m_RecordCount).m_Keyword = HttpUtility.UrlDecode(m_ElementArray(index).Keyword_String)
                    ljRs(m_RecordCount).m_DateLanded = CType(m_ElementArray(index).Date, Date)
                    ljRs(m_RecordCount).m_TimeLanded = CType(m_ElementArray(index).Time, Date)
                    ljRs(m_RecordCount).m_LandingCount = m_ElementArray(index).Count
                    ljRs(m_RecordCount).m_PageIndex = m_ElementArray(index).Index
                    ljRs(m_RecordCount).m_SourceIPAddress = m_ElementArray(index).Source_IPAddress
                    ljRs(m_RecordCount).m_RawData.m_RawData = m_ElementArray(index).Raw_Data
                    ljRs(m_RecordCount).m_RawData.m_RawData_Eclipsed = center_eclipse_Url(m_ElementArray(index).Raw_Data, 80)

                    ljRs(m_RecordCount).m_RawData.m_RawData_Filtered = filter_RawData(m_ElementArray(index).Raw_Data, m_ElementArray(index).SearchEngine)

                    m_RecordCount += 1

                End If

            Next

            appObj = Nothing
            ex_result = 0
        Catch ex As Exception
            If Not reader Is Nothing Then
                reader.Close()
            End If
            ex_result = 1
        End Try
        Return ex_result
    End Function
    Private Function center_eclipse_Url(m_Input As String, ByVal m_MaxLength As Integer) As String
        Dim m_Result As String = Nothing

        Dim m_RawLength As Integer = m_Input.Length
        Dim m_LeftPortion As String = Nothing
        Dim m_RightPortion As String = Nothing

        Dim m_Start As Integer = m_Input.IndexOf("?")
        If m_Start > 0 Then
            m_LeftPortion = m_Input.Substring(0, m_Start)
            m_RightPortion = m_Input.Substring(m_Start)
        Else
            m_LeftPortion = m_Input.ToLower
        End If

        m_Result = m_LeftPortion
        Return m_Result
    End Function
    ''' <summary>
    ''' Reduces a search URL to its path plus its search term and ad target. The query starts at
    ''' the first "?" and ends at a "#"; without a "?" before it, a "#" past position 0 starts
    ''' it. With neither, the whole URL comes back lowercased.
    ''' </summary>
    Private Function filter_RawData(m_RawData As String, ByVal m_SearchEngine As String) As String
        Dim m_Result As String = Nothing
        Dim m_raw_length As Integer = m_RawData.Length
        Dim m_LeftPortion As String = Nothing
        ' m_RightPortion starts as an empty string so the Length test below still works when
        ' neither '?' nor '#' splits the URL.
        Dim m_RightPortion As String = ""
        Dim m_MiddlePortion As String = Nothing

        Dim m_Center_Search As String = Nothing
        Dim m_Center_Ad As String = Nothing

        Dim m_Start As Integer = m_RawData.IndexOf("?")
        Dim m_Start2 As Integer = m_RawData.IndexOf("#")
        ' When the '#' comes before any '?', the Else If branch takes everything after the '#' as
        ' the query, including any '?' that follows it.
        If m_Start > 0 And (m_Start2 = -1 Or m_Start2 > m_Start) Then
            m_LeftPortion = m_RawData.Substring(0, m_Start)
            m_RightPortion = m_RawData.Substring(m_Start).Split("#"c)(0)
        ElseIf m_Start2 > 0 Then
            m_LeftPortion = m_RawData.Substring(0, m_Start2)
            m_RightPortion = m_RawData.Substring(m_Start2 + 1)
        Else
            m_LeftPortion = m_RawData.ToLower
        End If

        m_Result = m_LeftPortion

        If m_RightPortion.Length > 0 Then

            ' Only these exact hosts, compared lowercased, have parameters picked out; any other
            ' engine leaves the result as the bare left portion. ParseQueryString drops a leading
            ' '?' and URL-decodes the values it returns.
            Select Case m_SearchEngine.ToLower
                Case "search.aol.com", "ask.com", "www.ask.com", "google.com", "www.google.com"
                    m_Center_Search = System.Web.HttpUtility.ParseQueryString(m_RightPortion).Get("q")
                    m_Center_Ad = System.Web.HttpUtility.ParseQueryString(m_RightPortion).Get("adurl")
                Case "search.mywebsearch.com"
                    m_Center_Search = System.Web.HttpUtility.ParseQueryString(m_RightPortion).Get("searchfor")
                Case "googleads.g.doubleclick.net"
                    m_Center_Search = System.Web.HttpUtility.ParseQueryString(m_RightPortion).Get("kw0")
                    m_Center_Ad = System.Web.HttpUtility.ParseQueryString(m_RightPortion).Get("ref")
                Case Else

            End Select

            If Not m_Center_Search Is Nothing Then
                m_MiddlePortion = "?q=" & m_Center_Search
            End If
            If Not m_Center_Ad Is Nothing Then
                m_MiddlePortion = If(m_MiddlePortion Is Nothing, "?", m_MiddlePortion & "&") & "adurl=" & m_Center_Ad
            End If
            If Not m_MiddlePortion Is Nothing Then
                m_Result &= m_MiddlePortion
            End If
        End If

        Return m_Result
    End Function
#Region "PopulateMethod"

    ''' <summary>
    ''' Receives each unknown element in the landings file and takes no action, so such elements are
    ''' simply left out of the deserialized object.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal [sender] As [Object], ByVal e As XmlNodeEventArgs)
    End Sub 'serializer_UnknownNode

    ' Called when the Deserializer encounters an unknown attribute.
    Protected Sub serializer_UnknownAttribute(ByVal [sender] As [Object], ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub 'serializer_UnknownAttribute

#End Region
End Class

End Namespace
