' Builds the per-page bounce report from the bounce-rate XML file under App_Data. Both public
' methods deserialize the whole file and reduce each landing page to a lower-case path by cutting
' its query, scheme and host. Records for the same path on different hosts or with different
' queries therefore merge. The count method returns the number of distinct paths, which the caller
' can use to size the array that the create method fills. Each entry holds the summed landings,
' bounces and page views for one path, plus a bounce percentage from calculate_BounceRate.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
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

Public Class HKB_Landings_PageBounceRate_Report
    ''' <summary>
    ''' Returns the number of distinct normalized paths, or 0 if the file is missing, cannot be
    ''' deserialized, or has a record whose landing page is Nothing.
    ''' </summary>
    Public Function get_Report_Page_BounceRate_Count() As Integer
        Dim m_Success As Integer = 0
        Dim m_PageBounceRate_Count As Integer = 0
        Dim m_PageBounceRate_StreamReader As StreamReader = Nothing
        Dim m_UrlParse As String

        Try

            Dim m_PageBounceRate_DataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
            Dim serializer As New XmlSerializer(GetType(BounceRateData))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_PageBounceRate_StreamReader = New StreamReader(m_PageBounceRate_DataPath)
            Dim m_PageBounceRateData As New BounceRateData()
            m_PageBounceRateData = DirectCast(serializer.Deserialize(m_PageBounceRate_StreamReader), BounceRateData)

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()

            'Deserialize the XML DataFile Into Structure
            Dim m_BounceRecord() As BounceRateDataBounceRateRecord
            ' Save the structure to the new variable
            m_BounceRecord = m_PageBounceRateData.BounceRateRecord

            ' Check the length of the structure.
            m_PageBounceRate_Count = m_BounceRecord.Length


            Dim m_landingPageList As New List(Of String)  '' create a list to search and sort the data
            m_UrlParse = Nothing

            Dim m_Index As Integer
            Dim m_lengthOf As Integer
            Dim m_IndexSlash As Integer
            ' The loop bound is the raw record count; it is only the number of records to scan,
            ' not the result.
            For m_Index = 0 To m_PageBounceRate_Count - 1
                m_lengthOf = m_BounceRecord(m_Index).LandingPage.IndexOf("?")

                If m_lengthOf > 0 Then
                    m_UrlParse = m_BounceRecord(m_Index).LandingPage.Substring(0, m_lengthOf).ToLower() 'eclipse the url if neccssary
                Else
                    m_UrlParse = m_BounceRecord(m_Index).LandingPage.ToLower()
                End If


                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "http://", String.Empty, RegexOptions.IgnoreCase)
                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "https://", String.Empty, RegexOptions.IgnoreCase)

                m_IndexSlash = m_UrlParse.IndexOf("/")

                If m_IndexSlash > 1 Then
                    m_UrlParse = m_UrlParse.Substring(m_IndexSlash)
                End If

                ' Every value was lower-cased first, so pages that differ only in case count once.
                If Not m_landingPageList.Contains(m_UrlParse) Then 'add the value to the list if it's does not exist.
                    m_landingPageList.Add(m_UrlParse)

                End If


            Next

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()
            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Dispose()
            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader = Nothing

            ' Return the count of entries
            m_Success = m_landingPageList.Count

        Catch ex As Exception
            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Dispose()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader = Nothing
        End Try

        Return m_Success
    End Function

    ''' <summary>
    ''' Returns 0 after filling pBR from index 0 with one entry per distinct path, in first-seen
    ''' order. Returns 1 if anything throws, such as an index outside pBR or a record with bounces
    ''' but zero landings.
    ''' </summary>
    Public Function create_Report_Page_BounceRate(ByRef pBR() As structure_pageBounceRate, p_Count As Integer, p_DomainName As String) As Integer
        Dim m_Success As Integer = 2
        Dim m_PageBounceRate_StreamReader As StreamReader = Nothing


        Try

            Dim m_PageBounceRate_DataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
            Dim serializer As New XmlSerializer(GetType(BounceRateData))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_PageBounceRate_StreamReader = New StreamReader(m_PageBounceRate_DataPath)
            Dim m_PageBounceRateData As New BounceRateData()
            m_PageBounceRateData = DirectCast(serializer.Deserialize(m_PageBounceRate_StreamReader), BounceRateData)

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()

            'Deserialize the XML DataFile Into Structure
            Dim m_PageBounceRate_Index As Integer = 0
            ' Save the structure to the new variable
            Dim m_selectedRow() As BounceRateDataBounceRateRecord


            m_selectedRow = m_PageBounceRateData.BounceRateRecord

            ' Check the length of the structure.
            m_PageBounceRate_Index = m_selectedRow.Length


            ' The four lists are parallel: position i in each holds the path and the running
            ' totals for the same page, so they are only ever appended together.
            Dim stringUrlList As New List(Of String)  '' create a list to search and sort the data
            Dim intLandingList As New List(Of Integer)
            Dim intBounceList As New List(Of Integer)
            Dim intPageViews As New List(Of Integer)

            Dim m_UrlParse As String = Nothing
            Dim m_LandingCount As Integer = 0
            Dim m_BounceCount As Integer = 0
            Dim m_PageViews As Integer = 0

            Dim m_Index As Integer
            Dim m_Index_2 As Integer

            Dim m_lengthOf As Integer

            Dim m_IndexSlash As Integer

            For m_Index = 0 To m_PageBounceRate_Index - 1
                m_lengthOf = m_selectedRow(m_Index).LandingPage.IndexOf("?")

                If m_lengthOf > 0 Then
                    m_UrlParse = m_selectedRow(m_Index).LandingPage.Substring(0, m_lengthOf).ToLower() 'eclipse the url if neccssary
                Else
                    m_UrlParse = m_selectedRow(m_Index).LandingPage.ToLower()
                End If

                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "http://", String.Empty, RegexOptions.IgnoreCase)
                m_UrlParse = System.Text.RegularExpressions.Regex.Replace(m_UrlParse, "https://", String.Empty, RegexOptions.IgnoreCase)


                m_LandingCount = m_selectedRow(m_Index).LandingCount
                m_BounceCount = m_selectedRow(m_Index).BounceCount
                m_PageViews = m_selectedRow(m_Index).PageViews

                m_IndexSlash = m_UrlParse.IndexOf("/")

                If m_IndexSlash > 1 Then
                    m_UrlParse = m_UrlParse.Substring(m_IndexSlash)
                End If


                If Not stringUrlList.Contains(m_UrlParse) Then 'add the value to the list if it's does not exist.
                    stringUrlList.Add(m_UrlParse)
                    intLandingList.Add(m_LandingCount)
                    intBounceList.Add(m_BounceCount)
                    intPageViews.Add(m_PageViews)

                Else
                    ' The path is already listed, so this record's three counts are added to the
                    ' entry whose path compares equal.
                    For m_Index_2 = 0 To stringUrlList.Count - 1

                        If 0 = String.Compare(m_UrlParse, stringUrlList(m_Index_2)) Then   ' if the url string = the url stringlist then add the counts to the list
                            intLandingList(m_Index_2) = intLandingList(m_Index_2) + m_LandingCount  ''  increment the counter so we can finishe the enumerator
                            intBounceList(m_Index_2) = intBounceList(m_Index_2) + m_BounceCount  ''  increment the counter so we can finishe the enumerator
                            intPageViews(m_Index_2) = intPageViews(m_Index_2) + m_PageViews
                        End If
                    Next
                End If

            Next


            ' Preload with null values
            pBR(p_Count) = Nothing

            ' The element at p_Count was reset just before this loop, so pBR needs more than
            ' p_Count slots as well as one slot per distinct path, or the method returns 1.
            For m_Index_2 = 0 To stringUrlList.Count - 1
                ' Load the structure
                pBR(m_Index_2).pageRecord = stringUrlList(m_Index_2)
                pBR(m_Index_2).pageLandingCount = intLandingList(m_Index_2)
                pBR(m_Index_2).pageBounceCount = intBounceList(m_Index_2)
                pBR(m_Index_2).pageViewCount = intPageViews(m_Index_2)

                ' The rate uses the summed landings and bounces, not an average of per-record
                ' rates. Records with 1 of 4 and 3 of 4 bounces give 4 of 8, so 50.
                pBR(m_Index_2).pageBounceRate = calculate_BounceRate(intLandingList(m_Index_2), intBounceList(m_Index_2))

            Next


            ' Finish up
            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Dispose()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader = Nothing

            m_Success = 0

        Catch ex As Exception

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Close()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader.Dispose()

            If m_PageBounceRate_StreamReader IsNot Nothing Then m_PageBounceRate_StreamReader = Nothing

            m_Success = 1
        End Try

        Return m_Success
    End Function

    ''' <summary>
    ''' Returns bounces as a whole percentage of landings, or 0 when there are no bounces. The
    ''' division is done in Double and converted to Decimal, and CInt rounds to nearest with halves
    ''' going to the even number. So 1 of 3 gives 33.33 and then 33, and 1 of 8 gives 12.5 and then
    ''' 12. Bounces above landings give more than 100.
    ''' </summary>
    Public Function calculate_BounceRate(m_LandingCount As Integer, m_BounceCount As Integer) As Integer
        Dim m_calculatedPercentage As Decimal = Nothing
        Dim m_BounceCountInt As Integer = Nothing
        Dim m_calculatedFullDecimal As Decimal = Nothing

        Select Case m_BounceCount
            Case Is = 0
                m_calculatedPercentage = 0
            Case Else
                ' With bounces but zero landings the Double division is infinite, and
                ' Convert.ToDecimal throws OverflowException. create_Report_Page_BounceRate
                ' catches it and reports 1.
                m_calculatedFullDecimal = Convert.ToDecimal((m_BounceCount / m_LandingCount))
                m_calculatedPercentage = CInt(m_calculatedFullDecimal * 100)
        End Select

        Return m_calculatedPercentage
    End Function


    ''' <summary>
    ''' Elements that BounceRateData does not map are skipped, with no action taken here.
    ''' </summary>
    Protected Sub serializer_UnknownNode(sender As Object, e As XmlNodeEventArgs)
        ' Do nothing
    End Sub

    Protected Sub serializer_UnknownAttribute(sender As Object, e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr

    End Sub
End Class
End Namespace
