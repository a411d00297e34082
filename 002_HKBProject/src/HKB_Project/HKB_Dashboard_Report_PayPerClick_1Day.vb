Imports System
Imports System.IO
Imports System.Web
Imports System.Collections.Specialized
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Namespace HKB_Project
''' <summary>
''' Builds today's pay-per-click rows from ~/App_Data/HKB/PayPerClick.xml.
''' </summary>
Public Class HKB_Dashboard_Report_PayPerClick_1Day

    ''' <summary>
    ''' Counts the records whose DateLanded equals today's date, and returns 0 on any failure,
    ''' including a missing file. The array given to create_Report_Website_PayPerClicks needs at
    ''' least this many elements.
    ''' </summary>
    Public Function get_Report_Website_PayPerClicks_Count() As Integer
        ' Returned from both the normal and the error path, so a failure before the loop leaves it
        ' at 0.
        Dim m_Counter As Integer = 0
        ' Declared outside the Try so the Catch block can still close a reader that was opened
        ' before deserialization threw.
        Dim m_Reader As StreamReader = Nothing

        Try
            Dim m_FilePath As String = Nothing
            ' MapPath resolves the app-relative path through the current request; without an
            ' HttpContext this throws, and the Catch turns that into a count of 0.
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")

            ' The handlers attached next are raised for elements and attributes the
            ' HKB_PayPerClick type does not map; both handlers do nothing, so such content is
            ' skipped and reading goes on.
            Dim m_Serializer As New XmlSerializer(GetType(HKB_PayPerClick))

            AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            ' Opening a missing or locked file throws here, before any counting, so the method
            ' returns 0.
            m_Reader = New StreamReader(m_FilePath)
            Dim m_HKB_PayPerClick As New HKB_PayPerClick

            ' Deserialize reads the whole document into memory, replacing the empty object made on
            ' the line above; malformed XML throws and ends in the Catch.
            m_HKB_PayPerClick = CType(m_Serializer.Deserialize(m_Reader), HKB_PayPerClick)
            ' The reader can be closed at once because every record is already in memory; later
            ' steps only loop over the array.
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            Dim m_max As Integer = 0
            ' If the file yields no record array, GetLength below throws on Nothing and the method
            ' returns 0.
            Dim hkbPayPerClickArray() As HKB_PayPerClickPayPerClick_Record = m_HKB_PayPerClick.PayPerClick_Record
            m_max = hkbPayPerClickArray.GetLength(0)

            ' Formatting to yyyy-MM-dd and converting back gives today at midnight. A record
            ' matches only when its DateLanded carries no time of day.
            Dim m_Date2 As DateTime = DateTime.Now.ToString("yyyy-MM-dd")
            Dim m_Date1 As DateTime = DateAdd(DateInterval.Day, -7, m_Date2)
            Dim m_TotalTimeSpan As New TimeSpan
            m_TotalTimeSpan = m_Date2 - m_Date1
            Dim m_i As Integer

            ' Compares each record with today's midnight; for records landed today, today and
            ' yesterday, all at midnight, the count is 2.
            For m_i = 0 To (m_max - 1)
                If hkbPayPerClickArray(m_i).DateLanded = m_Date2 Then
                    m_Counter = m_Counter + 1
                End If
            Next
            ' Closing again, disposing and clearing leave m_Reader as Nothing on the normal path,
            ' matching what the Catch block does.
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If


        Catch ex As Exception
            ' Every exception is caught here and not rethrown; only the reader is released, and
            ' the counter keeps its value.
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

        ' Callers cannot tell a failure from a day with no clicks, since both give 0.
        Return m_Counter
    End Function

    ''' <summary>
    ''' Writes only today's records, packed from index 0 in file order, so ppCs(k) is the k-th
    ''' record from today and not file entry k. A failure partway through leaves the rows already
    ''' written in place.
    ''' </summary>
    Public Function create_Report_Website_PayPerClicks(ByRef ppCs() As structure_Dashboard_PayPerClicks_1Day, ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer
        ' Kept outside the Try so the Catch can release it.
        Dim m_Reader As StreamReader = Nothing
        Try
            Dim m_FilePath As String = Nothing
            ' The file is read again here rather than shared with the count method, so ppCs must
            ' be sized from a count of the same file contents.
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")

            Dim m_Serializer As New XmlSerializer(GetType(HKB_PayPerClick))

            AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            ' A missing file throws here, before anything is written to ppCs.
            m_Reader = New StreamReader(m_FilePath)
            Dim m_HKB_PayPerClick As HKB_PayPerClick = Nothing

            m_HKB_PayPerClick = New HKB_PayPerClick
            ' The whole document is deserialized at once, so the reader is closed straight after.
            m_HKB_PayPerClick = CType(m_Serializer.Deserialize(m_Reader), HKB_PayPerClick)
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            Dim m_max As Integer = 0
            Dim hkbPayPerClickArray() As HKB_PayPerClickPayPerClick_Record = m_HKB_PayPerClick.PayPerClick_Record
            m_max = hkbPayPerClickArray.GetLength(0)

            Dim m_Date2 As DateTime = DateTime.Now.ToString("yyyy-MM-dd")
            Dim m_Date1 As DateTime = DateAdd(DateInterval.Day, -7, m_Date2)
            Dim m_TotalTimeSpan As New TimeSpan
            m_TotalTimeSpan = m_Date2 - m_Date1
            Dim m_PayPerClick_Counter As Integer = 0
            Dim m_i As Integer
            Dim m_temp As String
            Dim m_Index As Integer
            Dim m_PagNameBeginningSlashIndex As Integer


            ' Records from today beyond the length of ppCs index past its end, and the Catch ends
            ' the report with the earlier rows kept.
            For m_i = 0 To (m_max - 1)
                If hkbPayPerClickArray(m_i).DateLanded = m_Date2 Then
                    m_temp = Nothing
                    ' Only a "?" after position 0 cuts the landing page; if "?" is the first
                    ' character, the whole string, query included, is lowercased.
                    m_Index = hkbPayPerClickArray(m_i).LandingPage.IndexOf("?")
                    If m_Index > 0 Then
                        m_temp = hkbPayPerClickArray(m_i).LandingPage.Substring(0, m_Index).ToLower
                    Else
                        m_temp = hkbPayPerClickArray(m_i).LandingPage.ToLower
                    End If
                    m_temp = Regex.Replace(m_temp, "http://", "", RegexOptions.IgnoreCase)
                    m_temp = Regex.Replace(m_temp, "https://", "", RegexOptions.IgnoreCase)
                    ' A slash past index 1 marks where the host ends, so "site.com/page.aspx"
                    ' becomes "/page.aspx"; a value with no slash keeps its host, such as
                    ' "site.com".
                    m_PagNameBeginningSlashIndex = m_temp.IndexOf("/")
                    If m_PagNameBeginningSlashIndex > 1 Then
                        m_temp = m_temp.Substring(m_PagNameBeginningSlashIndex)
                    End If


                    ' A fresh element for each row, so nothing left in the caller's array carries
                    ' into the new row.
                    ppCs(m_PayPerClick_Counter) = New structure_Dashboard_PayPerClicks_1Day
                    ppCs(m_PayPerClick_Counter).SearchEngine = hkbPayPerClickArray(m_i).SearchEngine
                    ppCs(m_PayPerClick_Counter).Campaign = hkbPayPerClickArray(m_i).Campaign
                    ppCs(m_PayPerClick_Counter).LandingPage = m_temp
                    ppCs(m_PayPerClick_Counter).DateLanded = hkbPayPerClickArray(m_i).DateLanded
                    ' The record's IPAddress is stored under the name SourceIPAddress.
                    ppCs(m_PayPerClick_Counter).SourceIPAddress = hkbPayPerClickArray(m_i).IPAddress
                    ppCs(m_PayPerClick_Counter).TimeLanded = hkbPayPerClickArray(m_i).TimeLanded
                    ppCs(m_PayPerClick_Counter).Referrer.raw_Referrer = hkbPayPerClickArray(m_i).URL_Referrer
                    ' Gives the referrer without its query string. A null referrer throws here,
                    ' and the outer catch ends the whole report at that point.
                    ppCs(m_PayPerClick_Counter).Referrer.ecl_Refferer = center_eclipse_Url(hkbPayPerClickArray(m_i).URL_Referrer, 100)
                    ' Gives the referrer's base part plus the search term and ad URL that
                    ' filter_RawData picks out for this engine.
                    ppCs(m_PayPerClick_Counter).Referrer.filtered = filter_RawData(hkbPayPerClickArray(m_i).URL_Referrer, hkbPayPerClickArray(m_i).SearchEngine)
                    ppCs(m_PayPerClick_Counter).Referrer.q = HttpUtility.ParseQueryString(hkbPayPerClickArray(m_i).URL_Referrer.Substring(hkbPayPerClickArray(m_i).URL_Referrer.IndexOf("?") + 1)).Get("q")
                    ppCs(m_PayPerClick_Counter).Referrer.adUrl = HttpUtility.ParseQueryString(hkbPayPerClickArray(m_i).URL_Referrer.Substring(hkbPayPerClickArray(m_i).URL_Referrer.IndexOf("?") + 1)).Get("adurl")
                    ' For google.com, a "url" parameter replaces the raw, shortened and filtered
                    ' referrer with its own value. "rurl" is used only when there is no "url".
                    ' Other engines keep the referrer values set above.
                    Select Case hkbPayPerClickArray(m_i).SearchEngine.ToLower

                        Case "google.com"
                            Dim m_boolFoundURLDefinedKeywords As Boolean = False
                            Dim m_NameValueCollection As NameValueCollection = HttpUtility.ParseQueryString(hkbPayPerClickArray(m_i).URL_Referrer.Substring(hkbPayPerClickArray(m_i).URL_Referrer.IndexOf("?") + 1))
                            ' The q term becomes the keywords unless a url or rurl parameter
                            ' replaces it below.
                            If (Not (m_NameValueCollection.Item("q") Is Nothing)) Then
                                ppCs(m_PayPerClick_Counter).Referrer.keywords = m_NameValueCollection.Item("q")
                            End If
                            If (Not (m_NameValueCollection.Item("url") Is Nothing)) Then
                                Dim m_temp_Keyword As String = Nothing
                                ' Everything after the last comma is dropped, so "a,b,c" gives
                                ' "a,b" and a value with no comma is kept whole.
                                If m_NameValueCollection.Item("url").Contains(",") Then
                                    m_temp_Keyword = m_NameValueCollection.Item("url").Substring(0, m_NameValueCollection.Item("url").LastIndexOf(","))
                                Else
                                    m_temp_Keyword = m_NameValueCollection.Item("url")
                                End If
                                ppCs(m_PayPerClick_Counter).Referrer.keywords = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.ecl_Refferer = center_eclipse_Url(m_temp_Keyword, 100)
                                ppCs(m_PayPerClick_Counter).Referrer.raw_Referrer = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.filtered = filter_RawData(m_temp_Keyword, hkbPayPerClickArray(m_i).SearchEngine)
                                m_boolFoundURLDefinedKeywords = True
                            End If
                            ' The flag set by the url branch keeps rurl from overwriting what url
                            ' already set.
                            If (Not (m_NameValueCollection.Item("rurl") Is Nothing)) And (Not m_boolFoundURLDefinedKeywords) Then
                                Dim m_temp_Keyword As String = Nothing
                                If m_NameValueCollection.Item("rurl").Contains(",") Then
                                    m_temp_Keyword = m_NameValueCollection.Item("rurl").Substring(0, m_NameValueCollection.Item("rurl").LastIndexOf(","))
                                Else
                                    m_temp_Keyword = m_NameValueCollection.Item("rurl")
                                End If
                                ppCs(m_PayPerClick_Counter).Referrer.keywords = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.ecl_Refferer = center_eclipse_Url(m_temp_Keyword, 100)
                                ppCs(m_PayPerClick_Counter).Referrer.raw_Referrer = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.filtered = filter_RawData(m_temp_Keyword, hkbPayPerClickArray(m_i).SearchEngine)
                                m_boolFoundURLDefinedKeywords = True
                            End If

                        ' Only the url parameter is used here; with no url, keywords is left as
                        ' the fresh element holds it and the referrer values above remain.
                        Case "googleads.g.doubleclick.net"
                            Dim m_NameValueCollection As NameValueCollection = HttpUtility.ParseQueryString(hkbPayPerClickArray(m_i).URL_Referrer.Substring(hkbPayPerClickArray(m_i).URL_Referrer.IndexOf("?") + 1))
                            If (Not (m_NameValueCollection.Item("url") Is Nothing)) Then
                                Dim m_temp_Keyword As String = Nothing
                                ' The same last-comma trim as in the google.com branch.
                                If m_NameValueCollection.Item("url").Contains(",") Then
                                    m_temp_Keyword = m_NameValueCollection.Item("url").Substring(0, m_NameValueCollection.Item("url").LastIndexOf(","))
                                Else
                                    m_temp_Keyword = m_NameValueCollection.Item("url")
                                End If
                                ppCs(m_PayPerClick_Counter).Referrer.keywords = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.ecl_Refferer = center_eclipse_Url(m_temp_Keyword, 100)
                                ppCs(m_PayPerClick_Counter).Referrer.raw_Referrer = m_temp_Keyword
                                ppCs(m_PayPerClick_Counter).Referrer.filtered = filter_RawData(m_temp_Keyword, hkbPayPerClickArray(m_i).SearchEngine)
                            End If

                        Case Else
                            ' Unlisted engines get no keywords, but q and adUrl above are still
                            ' filled in.
                            ppCs(m_PayPerClick_Counter).Referrer.keywords = Nothing

                    End Select
                    ' Advances only for records from today, which keeps ppCs packed with no gaps.
                    m_PayPerClick_Counter = m_PayPerClick_Counter + 1
                End If
            Next

            ' Repeats the release done after deserialization, so the normal path ends with
            ' m_Reader as Nothing.
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If


        Catch ex As Exception
            ' Any exception stops the loop at the current record; rows written before it stay in
            ' ppCs, and nothing is rethrown.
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

    End Function

    Private Function center_eclipse_Url(ByVal m_Input As String, ByVal m_MaxLength As Integer) As String
        Dim m_temp_Element As String = Nothing
        Dim m_StringLength As Integer = m_Input.Length

        Dim m_temp_PagfeFileName_Portion As String = Nothing
        Dim m_QueryString_Portion As String = Nothing


        Dim m_index As Integer
        m_index = m_Input.IndexOf("?")
        If m_index > 0 Then
            m_temp_PagfeFileName_Portion = m_Input.Substring(0, m_index)
            m_QueryString_Portion = m_Input.Substring(m_index)
        Else
            m_temp_PagfeFileName_Portion = m_Input.ToLower
        End If
        m_temp_Element = m_temp_PagfeFileName_Portion


        Return m_temp_Element

    End Function


    ''' <summary>
    ''' Rebuilds a referrer as its base part plus only the known search parameters; the engine name
    ''' is matched in lowercase, and a Nothing m_RawData throws at .Length.
    ''' </summary>
    Private Function filter_RawData(ByVal m_RawData As String, ByVal m_SearchEngine As String) As String
        Dim m_temp_Element As String = Nothing
        Dim m_StringLength As Integer = m_RawData.Length

        Dim m_temp_PagfeFileName_Portion As String = Nothing
        Dim m_QueryString_Portion As String = ""
        Dim m_index As Integer
        Dim keyphrase As String = Nothing
        Dim m_Keyword As String = Nothing
        Dim m_RawData_Keyword As String = Nothing
        Dim m_index2 As Integer
        m_index = m_RawData.IndexOf("?")
        m_index2 = m_RawData.IndexOf("#")
        ' The URL is split at "?" when no "#" comes before it, and the query ends at a "#".
        ' Otherwise a "#" past position 0 is the split, and the query follows it.
        If (m_index > 0) And (m_index2 = -1 Or m_index2 > m_index) Then
            m_temp_PagfeFileName_Portion = m_RawData.Substring(0, m_index)
            m_QueryString_Portion = m_RawData.Substring(m_index).Split("#"c)(0)
        Else
            If m_index2 > 0 Then
                m_temp_PagfeFileName_Portion = m_RawData.Substring(0, m_index2)
                m_QueryString_Portion = m_RawData.Substring(m_index2 + 1)
            Else
                ' With neither split, the result is the lowercased input, and the query stays
                ' empty, so no term is added.
                m_temp_PagfeFileName_Portion = m_RawData.ToLower
            End If

        End If
        m_temp_Element = m_temp_PagfeFileName_Portion

        'look and extract key variables, have a way of creating filters, q, kw
        If m_QueryString_Portion.Length > 0 Then
            ' For engines not listed, no term is found and only the base part before the split is
            ' returned.
            Select Case m_SearchEngine.ToLower
                Case "search.aol.com"
                    GoTo OptionGoogle
                Case "ask.com"
                    GoTo OptionGoogle
                Case "www.ask.com"
                    GoTo OptionGoogle
                Case "google"
                    GoTo OptionGoogle
                Case "google.com"
                    GoTo OptionGoogle
                Case "www.google.com"
OptionGoogle:
                    m_Keyword = HttpUtility.ParseQueryString(m_QueryString_Portion).Get("q")
                    m_RawData_Keyword = HttpUtility.ParseQueryString(m_QueryString_Portion).Get("adurl")
                    Exit Select

                Case "search.mywebsearch.com"
                    ' This engine carries its search term in "searchfor" and has no ad URL.
                    m_Keyword = HttpUtility.ParseQueryString(m_QueryString_Portion).Get("searchfor")
                    Exit Select

                Case "googleads.g.doubleclick.net"
                    ' The kw0 term is written out as q=, and the ref value as adurl=.
                    m_Keyword = HttpUtility.ParseQueryString(m_QueryString_Portion).Get("kw0")
                    m_RawData_Keyword = HttpUtility.ParseQueryString(m_QueryString_Portion).Get("ref")
                    Exit Select
            End Select

            ' ParseQueryString has already decoded the values, and they are appended without
            ' re-encoding; q alone gives "?q=shoes", both give "?q=shoes&adurl=...", and adurl
            ' alone gives "?adurl=...".
            If Not (m_Keyword Is Nothing) Then
                keyphrase = "?q=" & m_Keyword
            End If
            If Not (m_RawData_Keyword Is Nothing) Then
                keyphrase = keyphrase & IIf(keyphrase Is Nothing, "?", "&") & "adurl=" & m_RawData_Keyword
            End If
            If Not (keyphrase Is Nothing) Then
                m_temp_Element = m_temp_Element & keyphrase
            End If

        End If


        Return m_temp_Element

    End Function


    ''' <summary>
    ''' Does nothing, so an unmapped element is skipped and deserialization goes on.
    ''' </summary>
    Protected Sub serializer_UnknownNode( _
     ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    ''' <summary>
    ''' Reads the unknown attribute into a local and then ignores it, so deserialization goes on.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute( _
        ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

End Class
End Namespace
