Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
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
''' <summary>
''' Builds the per-page report from LandingRecord.xml: each distinct landing path with its keywords
''' and summed visit counts.
''' </summary>
Public Class HKB_Landings_DirectPageLandings_Report_Class
    Public Function get_Report_Direct_PageLandings_Count() As Integer
        Dim m_UrlParse As String = Nothing
        Dim m_PageLandings_Count As Integer = 0

        Dim m_LandingDataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
        Dim serializer As New XmlSerializer(GetType(LandingRecordData))
        ' Elements and attributes with no matching member are skipped by the serializer; these
        ' handlers only receive notice and take no action.
        AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
        AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute



        Dim reader As XmlTextReader = Nothing
        Try

            reader = New XmlTextReader(m_LandingDataPath)
            ' Stops the reader from fetching external entities or DTDs referenced by the file.
            reader.XmlResolver = Nothing
            Dim m_LandingRecordData As New LandingRecordData()
            m_LandingRecordData = DirectCast(serializer.Deserialize(reader), LandingRecordData)
            reader.Close()
            reader = Nothing


            'Deserialize the XML DataFile Into Structure
            Dim m_LandingRecord() As LandingRecordDataLandingRecord
            ' Save the structure to the new variable
            m_LandingRecord = m_LandingRecordData.LandingRecord

            m_PageLandings_Count = m_LandingRecord.Length

            m_UrlParse = Nothing

            Dim m_stringList As New List(Of String)  '' create a list to search and sort the data
            Dim m_Index As Integer
            Dim m_lengthOf As Integer
            For m_Index = 0 To m_LandingRecord.Length - 1 'loop through and route the data
                m_lengthOf = m_LandingRecord(m_Index).LandingPage.IndexOf("?")

                ' A "?" at position 0 is not cut, so that entry is kept whole.
                If m_lengthOf > 0 Then

                    m_UrlParse = m_LandingRecord(m_Index).LandingPage.Substring(0, m_lengthOf) 'eclipse the url if neccssary

                Else

                    m_UrlParse = m_LandingRecord(m_Index).LandingPage
                End If

                If Not m_stringList.Contains(m_UrlParse) Then 'add the value to the list if it's does not exist.
                    m_stringList.Add(m_UrlParse)
                End If
            Next
            m_LandingRecordData = Nothing
            m_PageLandings_Count = m_stringList.Count

        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
        End Try

        Return m_PageLandings_Count

    End Function

    ''' <summary>
    ''' Fills dPLs and returns 0 on success. Returns 1 if any step throws, including reading the
    ''' file, a record with no LandingPage, or a slot past the end of dPLs.
    ''' </summary>
    Public Function create_Report_Direct_PageLandings(ByRef dPLs() As structure_directPageLandings, p_Count As Integer, p_DomainName As String) As Integer
        Dim m_Success As Integer = 2
        Dim m_Logfile_StreamReader As StreamReader = Nothing

        Try

            Dim m_LandingDataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
            Dim serializer As New XmlSerializer(GetType(LandingRecordData))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_Logfile_StreamReader = New StreamReader(m_LandingDataPath)


            Dim m_LandingRecordData As New LandingRecordData()
            m_LandingRecordData = DirectCast(serializer.Deserialize(m_Logfile_StreamReader), LandingRecordData)

            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader.Close()


            'Deserialize the XML DataFile Into Structure
            Dim m_LandingRecord() As LandingRecordDataLandingRecord
            ' Save the structure to the new variable
            m_LandingRecord = m_LandingRecordData.LandingRecord

            Dim m_Length As Integer = m_LandingRecord.Length


            Dim stringUrlList As New List(Of String)  '' create a list to search and sort the data
            Dim stringKeywordList As New List(Of String)
            Dim intViewCount As New List(Of Integer)

            Dim m_UrlParse As String = Nothing
            Dim m_KeyParse As String = Nothing
            Dim m_ViewCount As Integer = 0

            Dim m_Index As Integer

            Dim m_lengthOf As Integer

            For m_Index = 0 To m_Length - 1 'loop through and route the data
                m_lengthOf = m_LandingRecord(m_Index).LandingPage.IndexOf("?")

                If m_lengthOf > 0 Then
                    m_UrlParse = m_LandingRecord(m_Index).LandingPage.Substring(0, m_lengthOf) 'eclipse the url if neccssary
                Else
                    m_UrlParse = m_LandingRecord(m_Index).LandingPage
                End If

                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "http://", String.Empty, RegexOptions.IgnoreCase)
                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "https://", String.Empty, RegexOptions.IgnoreCase)

                Dim m_IndexSlash As Integer = m_UrlParse.IndexOf("/")

                If m_IndexSlash > 1 Then
                    m_UrlParse = m_UrlParse.Substring(m_IndexSlash)
                End If

                m_KeyParse = m_LandingRecord(m_Index).Keyword_String  ' grab the dataset for the keyword
                m_ViewCount = m_LandingRecord(m_Index).Count

                If Not stringUrlList.Contains(m_UrlParse) Then 'add the value to the list if it's does not exist.
                    stringUrlList.Add(m_UrlParse)
                    stringKeywordList.Add(m_KeyParse)
                    intViewCount.Add(m_ViewCount)
                Else
                    Dim i As Integer
                    For i = 0 To stringUrlList.Count - 1

                        ' Each path is in stringUrlList once, so exactly one index matches. The
                        ' keyword and count lists stay aligned with it by index.
                        If 0 = String.Compare(m_UrlParse, stringUrlList(i)) Then   ' if the url string = the url stringlist then add the keyword to the list
                            stringKeywordList(i) = stringKeywordList(i) & ", " & m_KeyParse  ''  increment the counter so we can finishe the enumerator
                            intViewCount(i) = intViewCount(i) + m_ViewCount
                        End If
                    Next

                End If

            Next


            ' Preload with null values
            dPLs(p_Count) = Nothing

            Dim i1 As Integer
            ' Slots are written from index 0, one per distinct path, so dPLs must already hold
            ' that many. It must also hold index p_Count, which is cleared just above. A smaller
            ' array throws, and the method returns 1.
            For i1 = 0 To stringUrlList.Count - 1


                Dim m_KeywordSortList As New List(Of String)  '' create a list to search and sort the data
                Dim m_KeyWordArray() As String = Nothing

                ' All keywords for a page were joined with ", " in the first pass. Here they are
                ' split on ",", each part is trimmed, and repeats are dropped, as is any part
                ' containing "[]". The rest are sorted in the current culture's string order and
                ' rejoined.
                m_KeyWordArray = stringKeywordList(i1).Split(",")
                For k As Integer = 0 To m_KeyWordArray.Length - 1
                    m_KeyWordArray(k) = m_KeyWordArray(k).Trim()
                Next


                For Each stringOne As String In m_KeyWordArray

                    If Not m_KeywordSortList.Contains(stringOne) And Not stringOne.Contains("[]") Then
                        m_KeywordSortList.Add(stringOne)
                    End If

                Next
                m_KeywordSortList.Sort()


                ' Load the structure
                dPLs(i1).pageRecord = stringUrlList(i1)
                dPLs(i1).pageKeyword = String.Join(", ", m_KeywordSortList)
                dPLs(i1).pageRecord_Count = intViewCount(i1)
            Next



            ' Finish up
            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader.Close()

            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader.Dispose()

            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader = Nothing

            m_Success = 0

        Catch ex As Exception
            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader.Close()

            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader.Dispose()

            If m_Logfile_StreamReader IsNot Nothing Then m_Logfile_StreamReader = Nothing

            m_Success = 1
        End Try

        Return m_Success
    End Function

    Protected Sub serializer_UnknownNode(sender As Object, e As XmlNodeEventArgs)
        ' Do nothing
    End Sub

    Protected Sub serializer_UnknownAttribute(sender As Object, e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr

    End Sub


End Class
End Namespace
