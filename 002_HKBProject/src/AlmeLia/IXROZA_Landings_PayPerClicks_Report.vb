' Reads ~/App_Data/HKB/PayPerClick.xml with XmlSerializer into an HKB_PayPerClick object and
' reports on the records that landed from midnight seven days ago onward.
' get_Report_Website_PayPerClicks_Count applies that date test only to count records.
' create_Report_Website_PayPerClicks applies the same test while filling the caller's ppCs array,
' so the count is the number of slots the fill needs. For each kept record, the fill reduces the
' landing page to a path and builds referrer forms through center_eclipse_Url and filter_RawData,
' plus keywords for certain engines. Both public methods reload the file on every call and catch
' every exception, returning the count reached so far.
Imports System.Data.SqlClient

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace AlmeLia
''' <summary>
''' Report over PayPerClick.xml in App_Data/IXROZA, limited to records landed from midnight seven
''' days before today onward.
''' </summary>
Public Class IXROZA_Landings_PayPerClicks_Report

    ''' <summary>
    ''' Counts records whose DateLanded is at or after midnight seven days before today. It returns
    ''' 0 if the file cannot be read or parsed, and on a later failure it returns the count reached
    ''' so far.
    ''' </summary>
    Public Function get_Report_Website_PayPerClicks_Count() As Integer

        Dim ReportCount As Integer = 0
        Dim _FileName As String
        Dim clsIXROZA_PayPerClick As HKB_PayPerClick

        Dim inStream As StreamReader = Nothing

        Try
            ' Server.MapPath needs a current HTTP request; outside one HttpContext.Current is
            ' Nothing, so this throws and the Catch returns 0.
            _FileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")

            Dim objXmlSerializer As XmlSerializer
            objXmlSerializer = New XmlSerializer(GetType(HKB_PayPerClick))
            ' The serializer raises these events only for elements and attributes the
            ' HKB_PayPerClick mapping does not know; both handlers do nothing, so such XML is
            ' skipped and deserialization goes on.
            AddHandler objXmlSerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler objXmlSerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            Dim _recs_Count As Integer
            Dim _recs() As HKB_PayPerClickPayPerClick_Record

            inStream = New StreamReader(_FileName)

            clsIXROZA_PayPerClick = New HKB_PayPerClick
            clsIXROZA_PayPerClick = CType(objXmlSerializer.Deserialize(inStream), HKB_PayPerClick)

            If inStream IsNot Nothing Then
                ' The whole document is in memory after Deserialize, so the file is released
                ' before the records are walked.
                inStream.Close()
            End If

            Dim i As Integer
            _recs_Count = 0
            _recs = clsIXROZA_PayPerClick.PayPerClick_Record
            ' GetLength(0) of this one-dimensional array is its length; if PayPerClick_Record is
            ' Nothing, this throws and the Catch returns 0.
            _recs_Count = _recs.GetLength(0)

            ' Formatting Now as yyyy-MM-dd and converting back drops the time of day, giving
            ' midnight today. Example: at 14:30 today, Max is 00:00 today and Min is 00:00 seven
            ' days earlier, so a record landed at 00:00 on that earlier day counts and one landed
            ' a minute before does not.
            Dim dateLanded_Max As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim dateLanded_Min As Date = DateAdd(DateInterval.Day, -7, dateLanded_Max)
            Dim day_Span As TimeSpan = dateLanded_Max - dateLanded_Min

            For i = 0 To _recs_Count - 1

                ' There is no upper bound, so a record dated after today also counts.
                If _recs(i).DateLanded >= dateLanded_Min Then
                    ReportCount += 1
                End If

            Next

            ' The reader was already closed right after Deserialize, and repeating Close or
            ' Dispose on it has no further effect; setting the local to Nothing only drops the
            ' reference.
            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If

            If inStream IsNot Nothing Then
                inStream = Nothing
            End If

        Catch ex As Exception

            ' Any exception from the Try ends up here; the reader is released and the function
            ' still returns ReportCount as it stood when the exception hit.
            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If

            If inStream IsNot Nothing Then
                inStream = Nothing
            End If

        End Try

        Return ReportCount

    End Function

    ''' <summary>
    ''' Fills ppCs from index 0 with one entry per record passing the same date test as
    ''' get_Report_Website_PayPerClicks_Count, and returns how many were filled. ppCs is ByRef and
    ''' must already hold at least that many slots; writing past its end throws, the Catch swallows
    ''' it, and the result is the count set before the failure. The result is assigned only after a
    ''' record is stored, so it is 0 when nothing matches or the file cannot be read.
    ''' </summary>
    Public Function create_Report_Website_PayPerClicks(ByRef ppCs() As structure_PayPerClicks, _
          ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer

        Dim _FileName As String
        Dim clsIXROZA_PayPerClick As HKB_PayPerClick

        Dim inStream As StreamReader = Nothing

        Try
            _FileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")

            Dim objXmlSerializer As XmlSerializer
            objXmlSerializer = New XmlSerializer(GetType(HKB_PayPerClick))
            AddHandler objXmlSerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler objXmlSerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            Dim _recs_Count As Integer
            Dim _recs() As HKB_PayPerClickPayPerClick_Record

            inStream = New StreamReader(_FileName)
            clsIXROZA_PayPerClick = Nothing
            clsIXROZA_PayPerClick = New HKB_PayPerClick
            clsIXROZA_PayPerClick = CType(objXmlSerializer.Deserialize(inStream), HKB_PayPerClick)

            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            Dim i As Integer
            _recs_Count = 0
            _recs = clsIXROZA_PayPerClick.PayPerClick_Record
            _recs_Count = _recs.GetLength(0)

            Dim dateLanded_Max As Date = CDate(DateTime.Now.ToString("yyyy-MM-dd"))
            Dim dateLanded_Min As Date = DateAdd(DateInterval.Day, -7, dateLanded_Max)
            Dim day_Span As TimeSpan = dateLanded_Max - dateLanded_Min
            Dim pv_Count As Integer = 0


            For i = 0 To _recs_Count - 1

                If _recs(i).DateLanded >= dateLanded_Min Then

                    Dim landingPage As String = Nothing
                    ' parse out the query string
                    Dim index01 As Integer = _recs(i).LandingPage.IndexOf("?")
                    ' A '?' at index 0 makes IndexOf return 0, which fails the > 0 test, so the
                    ' whole string is kept and lowercased.
                    If index01 > 0 Then
                        landingPage = _recs(i).LandingPage.Substring(0, index01).ToLower

                    Else
                        landingPage = _recs(i).LandingPage.ToLower
                    End If

                    ' Clean base URL
                    landingPage = Text.RegularExpressions.Regex.Replace( _
                                                            landingPage, _
                                                            "http://", _
                                                            "", _
                                                            Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                          )

                    ' Regex.Replace removes every occurrence of the scheme, not only a leading
                    ' one; neither pattern contains a regex special character.
                    landingPage = Text.RegularExpressions.Regex.Replace( _
                                                            landingPage, _
                                                            "https://", _
                                                            "", _
                                                            Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                          )
                    Dim index_Slash As Integer = landingPage.IndexOf("/")

                    If index_Slash > 1 Then

                        landingPage = landingPage.Substring(index_Slash)

                    End If

                    ' Resets the slot at pv_Count so that no field from an earlier use of the same
                    ' array carries into this entry.
                    ppCs(pv_Count) = Nothing
                    ppCs(pv_Count).SearchEngine = _recs(i).SearchEngine
                    ppCs(pv_Count).Campaign = _recs(i).Campaign
                    ppCs(pv_Count).LandingPage = landingPage
                    ppCs(pv_Count).DateLanded = _recs(i).DateLanded
                    ppCs(pv_Count).SourceIPAddress = _recs(i).IPAddress
                    ppCs(pv_Count).TimeLanded = _recs(i).TimeLanded

                    ppCs(pv_Count).Referrer.raw_Referrer = _recs(i).URL_Referrer
                    ' center_eclipse_Url gives the referrer without its query, and filter_RawData
                    ' gives a rebuilt form that keeps only the search keyword and ad URL; both are
                    ' replaced below for doubleclick referrers.
                    ppCs(pv_Count).Referrer.ecl_Refferer = center_eclipse_Url(_recs(i).URL_Referrer, 100)
                    ppCs(pv_Count).Referrer.filtered = filter_RawData(_recs(i).URL_Referrer, _recs(i).SearchEngine)
                    ' The parameters are read from the referrer's query, the part after "?".
                    Dim referrer_Query As String = _recs(i).URL_Referrer.Substring(_recs(i).URL_Referrer.IndexOf("?") + 1)
                    ' When the referrer has no '?', IndexOf gives -1, so the Substring starts at 0
                    ' and the whole referrer is parsed as a query.
                    ppCs(pv_Count).Referrer.q = System.Web.HttpUtility.ParseQueryString(referrer_Query).Get("q")
                    ppCs(pv_Count).Referrer.adUrl = System.Web.HttpUtility.ParseQueryString(referrer_Query).Get("adurl")

                    Select Case _recs(i).SearchEngine.ToLower

                        Case "google.com"

                            Dim mReferrer As Collections.Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(referrer_Query)
                            If mReferrer("q") IsNot Nothing Then
                                ppCs(pv_Count).Referrer.keywords = mReferrer("q")
                            End If

                        Case "googleads.g.doubleclick.net"

                            Dim mReferrer As Collections.Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(referrer_Query)
                            If mReferrer("url") IsNot Nothing Then
                                Dim _keyword As String = Nothing
                                ' Only the text before the last comma is kept: a url value 'a,b,c'
                                ' gives 'a,b', and with no comma the whole value is used. That
                                ' value then replaces the raw, shortened and filtered referrer
                                ' fields set above.
                                If mReferrer("url").Contains(",") Then
                                    _keyword = mReferrer("url").Substring(0, mReferrer("url").LastIndexOf(","))
                                Else
                                    _keyword = mReferrer("url")
                                End If

                                ppCs(pv_Count).Referrer.keywords = _keyword
                                ppCs(pv_Count).Referrer.ecl_Refferer = center_eclipse_Url(_keyword, 100)
                                ppCs(pv_Count).Referrer.raw_Referrer = _keyword
                                ppCs(pv_Count).Referrer.filtered = filter_RawData(_keyword, _recs(i).SearchEngine)
                            End If

                        Case Else
                            ppCs(pv_Count).Referrer.keywords = Nothing
                    End Select

                    pv_Count += 1
                    ' Assigning to the function name sets the return value, so after every stored
                    ' record it equals the number of filled slots.
                    create_Report_Website_PayPerClicks = pv_Count
                End If

            Next

            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If

            If inStream IsNot Nothing Then
                inStream = Nothing
            End If


        Catch ex As Exception

            ' The reader is released, and the function returns the number of slots filled before
            ' the exception, or 0 if there were none.
            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If

            If inStream IsNot Nothing Then
                inStream = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns the input cut before its first '?', keeping its case; when there is no '?' past
    ''' index 0, the whole input is returned lowercased. Example: 'Site.com/A?x=1' gives
    ''' 'Site.com/A', and 'Site.com/A' gives 'site.com/a'. A Nothing input throws at m_Input.Length.
    ''' </summary>
    Private Function center_eclipse_Url(ByVal m_Input As String, ByVal m_MaxLength As Integer) As String

        Dim returnValue As String = Nothing

        Dim inputLength As Integer = m_Input.Length

        Dim base_Url As String = Nothing
        Dim query_String As String = Nothing

        Dim index01 As Integer = m_Input.IndexOf("?")
        If index01 > 0 Then
            base_Url = m_Input.Substring(0, index01)
            query_String = m_Input.Substring(index01)

        Else
            base_Url = m_Input.ToLower
        End If

        returnValue = base_Url

        Return returnValue


    End Function

    ''' <summary>
    ''' Rebuilds a URL as its base plus only a q and an adurl parameter, whose values are read from
    ''' the query under parameter names that depend on m_SearchEngine. Example: 'a.com/P#q=shoes'
    ''' with engine 'google.com' splits at '#' into base 'a.com/P' and query 'q=shoes', and yields
    ''' 'a.com/P?q=shoes'.
    ''' </summary>
    Private Function filter_RawData(ByVal m_RawData As String, ByVal m_SearchEngine As String) As String

        Dim returnValue As String = Nothing
        Dim rawLength As Integer = m_RawData.Length
        Dim base_Url As String = Nothing
        Dim query_String As String = ""

        Dim _keyword As String = Nothing
        Dim _keywords As String = Nothing
        Dim _adUrl As String = Nothing

        Dim index01 As Integer = m_RawData.IndexOf("?")
        Dim index02 As Integer = m_RawData.IndexOf("#")

        ' A "#" past position 0 is the split point unless a "?" comes before it.
        If index01 > 0 And (index02 = -1 Or index02 > index01) Then
            base_Url = m_RawData.Substring(0, index01)
            If index02 > index01 Then
                ' In this branch the query keeps its leading '?' and stops before the '#'.
                query_String = m_RawData.Substring(index01, index02 - index01)
            Else
                query_String = m_RawData.Substring(index01)
            End If
        ElseIf index02 > 0 Then
            ' This branch is also reached when '#' comes before '?', so the query then holds
            ' everything after '#', including the '?' part.
            base_Url = m_RawData.Substring(0, index02)
            query_String = m_RawData.Substring(index02 + 1)
        Else
            ' Only this branch lowercases; the split branches keep the base's case.
            base_Url = m_RawData.ToLower
        End If


        returnValue = base_Url

        ' With no query, the base is returned unchanged.
        If query_String.Length > 0 Then

            Select Case m_SearchEngine.ToLower

                Case "search.aol.com", "ask.com", "www.ask.com", "google", "google.com", "www.google.com"

                    ' ParseQueryString returns decoded values, which are appended below without
                    ' re-encoding; Get returns Nothing for a missing name, so that part is left
                    ' out.
                    _keyword = System.Web.HttpUtility.ParseQueryString(query_String).Get("q")
                    _adUrl = System.Web.HttpUtility.ParseQueryString(query_String).Get("adurl")

                Case "search.mywebsearch.com"

                    _keyword = System.Web.HttpUtility.ParseQueryString(query_String).Get("searchfor")

                Case "googleads.g.doubleclick.net"

                    _keyword = System.Web.HttpUtility.ParseQueryString(query_String).Get("kw0")
                    _adUrl = System.Web.HttpUtility.ParseQueryString(query_String).Get("ref")

                ' Other engines set neither value, so only the base is returned.
                Case Else

            End Select

            If _keyword IsNot Nothing Then
                _keywords = "?q=" + _keyword
            End If

            ' The first part found opens with '?' and the second joins with '&', giving
            ' 'base?q=kw&adurl=url', 'base?q=kw' or 'base?adurl=url'.
            If _adUrl IsNot Nothing Then
                If _keywords Is Nothing Then
                    _keywords = "?adurl=" + _adUrl
                Else
                    _keywords += "&adurl=" + _adUrl
                End If
            End If

            If _keywords IsNot Nothing Then

                returnValue += _keywords

            End If

        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' The serializer raises this for XML the target type does not map; the handler is empty, so
    ''' that content is ignored.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        ' The attribute is read into a local, and nothing else is done with it.
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

End Class
End Namespace
