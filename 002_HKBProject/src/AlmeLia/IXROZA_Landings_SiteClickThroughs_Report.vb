' Reads ~/App_Data/HKB/BounceRate.xml with XmlSerializer into a BounceRateData object and groups
' its records by landing page. Each record's LandingPage is reduced to a lowercase path with no
' query, scheme or host, and records that reduce to the same path form one group.
' get_Report_Website_ClickThroughs_Count returns the number of groups. That is also the number of
' slots create_Report_Website_ClickThroughs writes into the caller's sCTs array, along with each
' group's summed landing, bounce and page-view counts. Both methods reload the file on each call
' and catch every exception.
Imports System.Data.SqlClient

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace AlmeLia
''' <summary>
''' Report over BounceRate.xml in App_Data/IXROZA, grouped by landing page path. Every record
''' counts, since there is no date filter.
''' </summary>
Public Class IXROZA_Landings_SiteClickThroughs_Report


    Public Function get_Report_Website_ClickThroughs_Count() As Integer

        Dim _recs_count As Integer = 0
        Dim _FileName As String

        Dim inStream As StreamReader = Nothing

        Try

            ' MapPath needs HttpContext.Current, so outside a web request this throws and the
            ' method returns 0.
            _FileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")

            Dim objXmlSerializer As XmlSerializer
            objXmlSerializer = New XmlSerializer(GetType(BounceRateData))
            AddHandler objXmlSerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler objXmlSerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            Dim clsBounceRateData As BounceRateData

            Dim _recs As Integer
            Dim _xml_Recs() As BounceRateDataBounceRateRecord

            inStream = New StreamReader(_FileName)
            clsBounceRateData = New BounceRateData
            clsBounceRateData = CType(objXmlSerializer.Deserialize(inStream), BounceRateData)

            If inStream IsNot Nothing Then
                ' The data is fully in memory after Deserialize, so the file is released before
                ' the loop.
                inStream.Close()
            End If

            _recs = 0
            _xml_Recs = clsBounceRateData.BounceRateRecord
            ' If BounceRateRecord is Nothing, reading Length throws and the result stays 0.
            _recs = _xml_Recs.Length
            Dim i As Integer
            Dim _uniqueUrls As New List(Of String)

            Dim _landingPage As String = Nothing
            For i = 0 To _recs - 1

                Dim index02 As Integer = _xml_Recs(i).LandingPage.IndexOf("?")
                If index02 > 0 Then
                    _landingPage = _xml_Recs(i).LandingPage.Substring(0, index02).ToLower

                Else
                    _landingPage = _xml_Recs(i).LandingPage.ToLower
                End If

                ' Clean base URL
                _landingPage = Text.RegularExpressions.Regex.Replace( _
                                                        _landingPage, _
                                                        "http://", _
                                                        "", _
                                                        Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                      )

                _landingPage = Text.RegularExpressions.Regex.Replace( _
                                                        _landingPage, _
                                                        "https://", _
                                                        "", _
                                                        Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                      )
                Dim index_Slash As Integer = _landingPage.IndexOf("/")

                If index_Slash > 1 Then

                    _landingPage = _landingPage.Substring(index_Slash)

                End If

                ' List.Contains is a linear scan, so grouping takes time proportional to the
                ' number of records times the number of distinct paths.
                If Not _uniqueUrls.Contains(_landingPage) Then

                    _uniqueUrls.Add(_landingPage)

                End If

            Next

            _recs_count = _uniqueUrls.Count

            ' The reader was closed after Deserialize; repeating Close and Dispose has no further
            ' effect.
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

        Return _recs_count


    End Function


    ''' <summary>
    ''' Writes one entry per distinct path into sCTs at indexes 0 through the distinct count minus
    ''' 1. It returns 0 on success or 1 if anything in the Try throws. sCTs must already have at
    ''' least that many slots, such as the number get_Report_Website_ClickThroughs_Count returns
    ''' from the same file. A shorter array throws during the write and gives 1, possibly after some
    ''' slots were filled.
    ''' </summary>
    Public Function create_Report_Website_ClickThroughs(ByRef sCTs() As structure_SiteClickThroughs, _
              ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer

        Dim functionReturnValue As Integer = 2

        Dim _FileName As String

        Dim inStream As StreamReader = Nothing

        Try

            _FileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")

            Dim objXmlSerializer As XmlSerializer
            objXmlSerializer = New XmlSerializer(GetType(BounceRateData))
            AddHandler objXmlSerializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler objXmlSerializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            Dim clsBounceRateData As BounceRateData

            Dim _recs As Integer
            Dim _xml_Recs() As BounceRateDataBounceRateRecord

            inStream = New StreamReader(_FileName)
            clsBounceRateData = New BounceRateData
            clsBounceRateData = CType(objXmlSerializer.Deserialize(inStream), BounceRateData)

            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            _recs = 0
            _xml_Recs = clsBounceRateData.BounceRateRecord
            _recs = _xml_Recs.Length
            Dim i As Integer
            ' The four lists run in parallel: index j of each count list belongs to the path at
            ' index j of _uniqueUrls.
            Dim _uniqueUrls As New List(Of String)
            Dim _LandingCount As New List(Of Integer)
            Dim _BounceCount As New List(Of Integer)
            Dim _ViewCount As New List(Of Integer)


            Dim _landingPage As String = Nothing
            Dim _LandingCounter As Integer = 0
            Dim _BounceCounter As Integer = 0
            Dim _ViewCounter As Integer = 0

            For i = 0 To _recs - 1

                Dim index02 As Integer = _xml_Recs(i).LandingPage.IndexOf("?")
                If index02 > 0 Then
                    _landingPage = _xml_Recs(i).LandingPage.Substring(0, index02).ToLower

                Else
                    _landingPage = _xml_Recs(i).LandingPage.ToLower
                End If

                ' Clean base URL
                _landingPage = Text.RegularExpressions.Regex.Replace( _
                                                        _landingPage, _
                                                        "http://", _
                                                        "", _
                                                        Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                      )

                _landingPage = Text.RegularExpressions.Regex.Replace( _
                                                        _landingPage, _
                                                        "https://", _
                                                        "", _
                                                        Text.RegularExpressions.RegexOptions.IgnoreCase _
                                                      )
                ' The counters are read before the path is trimmed; a value CInt cannot convert
                ' throws, and the method returns 1.
                _LandingCounter = CInt(_xml_Recs(i).LandingCount)
                _BounceCounter = CInt(_xml_Recs(i).BounceCount)
                _ViewCounter = CInt(_xml_Recs(i).PageViews)

                Dim index_Slash As Integer = _landingPage.IndexOf("/")

                If index_Slash > 1 Then

                    _landingPage = _landingPage.Substring(index_Slash)

                End If


                If Not _uniqueUrls.Contains(_landingPage) Then

                    _uniqueUrls.Add(_landingPage)
                    _LandingCount.Add(_LandingCounter)
                    _BounceCount.Add(_BounceCounter)
                    _ViewCount.Add(_ViewCounter)

                Else
                    Dim j As Integer
                    ' Adds this record's counters to the existing group. Example: '/home' with 3
                    ' landings, 1 bounce and 5 views, followed by '/home' with 2, 0 and 4, leaves
                    ' 5, 1 and 9 at its index.
                    For j = 0 To _uniqueUrls.Count - 1
                        If 0 = String.Compare(_landingPage, _uniqueUrls.Item(j)) Then

                            _LandingCount.Item(j) += _LandingCounter
                            _BounceCount.Item(j) += _BounceCounter
                            _ViewCount.Item(j) += _ViewCounter

                        End If
                    Next
                End If

            Next

            ' Resets only the slot at p_Count; the loop below sets just the four page fields of
            ' each slot from 0 upward.
            sCTs(p_Count) = Nothing

            Dim m_Count As Integer

            For m_Count = 0 To _uniqueUrls.Count - 1

                sCTs(m_Count).pageRecord = _uniqueUrls.Item(m_Count)
                sCTs(m_Count).pageLandingCount = _LandingCount.Item(m_Count)
                sCTs(m_Count).pageBounceCount = _BounceCount.Item(m_Count)
                sCTs(m_Count).pageViewCount = _ViewCount.Item(m_Count)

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


            ' Reached only when every step above succeeded.
            functionReturnValue = 0

        Catch ex As Exception

            If inStream IsNot Nothing Then
                inStream.Close()
            End If

            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If

            If inStream IsNot Nothing Then
                inStream = Nothing
            End If

            ' Any exception leads here after the reader is released, so the caller sees 1 and sCTs
            ' may be partly filled.
            functionReturnValue = 1

        End Try

        Return functionReturnValue


    End Function

    ''' <summary>
    ''' The handler is empty, so XML that the BounceRateData mapping does not know is skipped.
    ''' </summary>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub

    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        ' Reads the attribute into a local and does nothing more.
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

End Class
End Namespace
