Imports System
Imports System.Web
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web.UI
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web.HttpServerUtility
Imports System.TimeSpan

Namespace HKB_Project
#Region "Structures and classes for the reports"

#Region "Keyword optimization"
''' <summary>
''' Reads LandingKeyword.xml and groups landing pages with the keywords that led to them.
''' get_Report_Count and create_Keyword_Statistics_Report normalise pages the same way, so both find
''' the same number of distinct pages.
''' </summary>
Public Class HKB_Keyword_Report_RawKeywords
    Public Sub New()
    End Sub


    ''' <returns>Integer</returns>
    Public Function get_Report_Count()
        ' Assigned only after the loop finishes, so any failure returns 0.
        Dim m_Count As Integer = 0
        Dim m_DataSerialPath As String
        Dim m_XMLStream As StreamReader = Nothing

        Try

            'Set the serialized xml object location
            m_DataSerialPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")

            'Get the KWs count
            Dim reader As New XmlSerializer(GetType(Landing_Keyword_Data))
            'Attach Handler to Catch Unknown Nodes
            AddHandler reader.UnknownNode, AddressOf serializer_UnknownNode
            'Attach Handler to Catch Unknown Attributes
            AddHandler reader.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' A missing or locked file throws here. The catch swallows it and the count stays 0.
            m_XMLStream = New StreamReader(m_DataSerialPath)

            Dim xmlDocument_Landing_Keyword_Data As New Landing_Keyword_Data
            xmlDocument_Landing_Keyword_Data = DirectCast(reader.Deserialize(m_XMLStream), Landing_Keyword_Data)

            ' Closed as soon as the file is deserialised, so the file is not held open while
            ' records are processed.
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If

            Dim xmlDocument_Landing_Keyword_DataLanding_Record() As Landing_Keyword_DataLanding_Record
            xmlDocument_Landing_Keyword_DataLanding_Record = xmlDocument_Landing_Keyword_Data.Landing_Record

            ' If Landing_Record or any LandingPage is Nothing, the exception is caught and the
            ' method returns 0.
            Dim m_Landing_Record_Count As Integer = xmlDocument_Landing_Keyword_DataLanding_Record.GetLength(0)


            Dim m_landingPage_List As New List(Of String)


            Dim i1LS As Integer

            For i1LS = 0 To m_Landing_Record_Count - 1


                Dim m_landingPage As String = Nothing

                ' Only a '?' after position 0 strips the query string. A '?' at position 0 leaves
                ' the string whole.
                Dim m_index As Integer = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.IndexOf("?")
                If m_index > 0 Then

                    m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.Substring(0, m_index).ToLower()

                Else

                    m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.ToLower()

                End If
                ' Removes every occurrence of the scheme text, ignoring case, not only a leading
                ' one.
                m_landingPage = Regex.Replace(m_landingPage, "http://", "", RegexOptions.IgnoreCase)
                m_landingPage = Regex.Replace(m_landingPage, "https://", "", RegexOptions.IgnoreCase)
                m_index = m_landingPage.IndexOf("/")
                If m_index > 1 Then

                    m_landingPage = m_landingPage.Substring(m_index)

                End If

                ' Duplicates are checked after lowercasing, so pages that differ only in case or
                ' query string count once.
                If Not m_landingPage_List.Contains(m_landingPage) Then
                    m_landingPage_List.Add(m_landingPage)
                End If
            Next

            'Set the Return Value
            m_Count = m_landingPage_List.Count


            ' The reader is already closed. Closing and disposing it again has no further effect.
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If

        Catch ex As Exception
            'ERROR Handler Cleanup -----------------------------------------
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If
        End Try


        Return m_Count

    End Function 'ENd of Get Keyword Count


    ''' <returns>Structure of Raw Keyword Data with LandingPage and Keyword List</returns>
    Public Function create_Keyword_Statistics_Report(ByRef kwS() As structure_Keyword_Report_RawData, ByVal m_Count As Integer) As Integer
        ' Return codes: 2 at start, 0 on success, 1 when any exception was caught.
        Dim m_return As Integer = 2
        Dim m_DataSerialPath As String
        Dim m_XMLStream As StreamReader = Nothing

        Try

            'Set the serialized xml object location
            m_DataSerialPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")

            'Get the KWs count
            Dim reader As New XmlSerializer(GetType(Landing_Keyword_Data))
            'Attach Handler to Catch Unknown Nodes
            AddHandler reader.UnknownNode, AddressOf serializer_UnknownNode
            'Attach Handler to Catch Unknown Attributes
            AddHandler reader.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' The file is read again rather than reused from get_Report_Count. If it changes
            ' between the two calls, the page count can differ.
            m_XMLStream = New StreamReader(m_DataSerialPath)

            Dim xmlDocument_Landing_Keyword_Data As New Landing_Keyword_Data
            xmlDocument_Landing_Keyword_Data = DirectCast(reader.Deserialize(m_XMLStream), Landing_Keyword_Data)

            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If

            Dim xmlDocument_Landing_Keyword_DataLanding_Record() As Landing_Keyword_DataLanding_Record
            xmlDocument_Landing_Keyword_DataLanding_Record = xmlDocument_Landing_Keyword_Data.Landing_Record

            ' Any exception from here on, including an index past the end of kwS, makes the method
            ' return 1.
            Dim m_Landing_Record_Count As Integer = xmlDocument_Landing_Keyword_DataLanding_Record.GetLength(0)


            Dim m_landingPage_List As New List(Of String)
            Dim keywordData As String = Nothing


            Dim i1LS As Integer

            For i1LS = 0 To m_Landing_Record_Count - 1

                'intermediate signals
                Dim m_landingPage As String = Nothing

                Dim m_index As Integer = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.IndexOf("?")
                If m_index > 0 Then

                    m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.Substring(0, m_index).ToLower()

                Else

                    m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1LS).LandingPage.ToLower()

                End If
                m_landingPage = Regex.Replace(m_landingPage, "http://", "", RegexOptions.IgnoreCase)
                m_landingPage = Regex.Replace(m_landingPage, "https://", "", RegexOptions.IgnoreCase)
                m_index = m_landingPage.IndexOf("/")
                If m_index > 1 Then

                    m_landingPage = m_landingPage.Substring(m_index)

                End If

                If Not m_landingPage_List.Contains(m_landingPage) Then
                    m_landingPage_List.Add(m_landingPage)
                End If
            Next

            'Sort the list of Website
            m_landingPage_List.Sort()

            'Create the keywords Report content
            'Set Counter to Zero
            For i1LS = 0 To m_landingPage_List.Count - 1
                'Set each indivudual reference
                kwS(i1LS) = New structure_Keyword_Report_RawData
                ' kwS must have at least one slot per distinct normalised page. Slot i holds the
                ' i-th page in sorted order.
                kwS(i1LS).m_landingPage = m_landingPage_List(i1LS)
                ' Shortens the page name to fit 65 characters for display, keeping the last path
                ' segment.
                kwS(i1LS).m_landingPage_Eclipsed = eclipse_PageName(m_landingPage_List(i1LS), 65)
            Next


            'Get the Landing Pages
            For i = 0 To kwS.Length - 1

                'Reset my array list landing page
                Dim m_KeyWordList As New List(Of String)
                Dim m_KeyWordList_Result As New StringBuilder
                keywordData = String.Empty

                'For the Attendent Landing PAge get the KWs
                For i1 = 0 To xmlDocument_Landing_Keyword_DataLanding_Record.Length - 1


                    'intermediate signals
                    Dim m_landingPage As String = Nothing

                    Dim m_index As Integer = xmlDocument_Landing_Keyword_DataLanding_Record(i1).LandingPage.IndexOf("?")
                    If m_index > 0 Then

                        m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1).LandingPage.Substring(0, m_index).ToLower()

                    Else

                        m_landingPage = xmlDocument_Landing_Keyword_DataLanding_Record(i1).LandingPage.ToLower()

                    End If
                    m_landingPage = Regex.Replace(m_landingPage, "http://", "", RegexOptions.IgnoreCase)
                    m_landingPage = Regex.Replace(m_landingPage, "https://", "", RegexOptions.IgnoreCase)
                    m_index = m_landingPage.IndexOf("/")
                    If m_index > 1 Then

                        m_landingPage = m_landingPage.Substring(m_index)

                    End If

                    ' Must use exactly the normalisation above, or keywords would not match their
                    ' page. Both sides are lowercase, so case cannot cause a mismatch.
                    If 0 = String.Compare(kwS(i).m_landingPage, m_landingPage) Then

                        'Get the KWs fromn the XNML
                        Dim xmlStructure_Landing_Keyword_DataLanding_RecordKeyword_Record() As Landing_Keyword_DataLanding_RecordKeyword_Record
                        xmlStructure_Landing_Keyword_DataLanding_RecordKeyword_Record = xmlDocument_Landing_Keyword_DataLanding_Record(i1).Keyword_Record
                        ' A record with no Keyword_Record array throws here, and the method
                        ' returns 1.
                        Dim m_Keyword_Record_Count As Integer = xmlStructure_Landing_Keyword_DataLanding_RecordKeyword_Record.Length

                        'process the KWs
                        For i2 = 0 To m_Keyword_Record_Count - 1
                            ' Keywords are stored URL-encoded, so "red+shoes" becomes "red shoes".
                            ' Duplicates are checked on the decoded text and are case-sensitive.
                            Dim m_KeyWord As String = HttpUtility.UrlDecode(xmlStructure_Landing_Keyword_DataLanding_RecordKeyword_Record(i2).Keyword)
                            If Not m_KeyWordList.Contains(m_KeyWord) Then
                                m_KeyWordList.Add(m_KeyWord)
                            End If
                        Next

                    End If

                Next

                If m_KeyWordList.Count >= 1 Then

                    ' A keyword that decodes to Nothing is stored at most once, because of the
                    ' Contains check above, so one Remove clears it.
                    m_KeyWordList.Remove(Nothing)
                    m_KeyWordList.Sort()
                    For Each item In m_KeyWordList

                        If Not item Is Nothing Then m_KeyWordList_Result.Append(item.ToString + ", ")

                    Next

                    'reset
                    keywordData = Nothing
                    ' "apple, pear, " first loses the trailing space, then the trailing comma,
                    ' giving "apple, pear".
                    keywordData = m_KeyWordList_Result.ToString.TrimEnd().TrimEnd(Convert.ToChar(","))

                End If

                'Prepare to loop the next record
                'Add the key word item to the referencing landing page
                kwS(i).m_keywordData = keywordData
                m_KeyWordList.Clear()

            Next i


            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If

            'SET THE SUCCESS CODE 
            m_return = 0

        Catch ex As Exception
            'ERROR Handler Cleanup -----------------------------------------
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If

            'SET THE ERROR CODE 
            m_return = 1

        End Try


        ' kwS has been filled up to the point of failure even when 1 is returned.
        Return m_return

    End Function 'End of Keyword Report created (RAW)

    ''' <returns>String</returns>
    Private Function eclipse_PageName(ByVal m_Input As String, ByVal m_MaxLength As Integer) As String


        'CONTROL THE LENGTH OF PageName
        Dim m_Return As String = Nothing


        'Control the length of the page name
        If m_Input.Length <= m_MaxLength Then

            ' Names that already fit are returned unchanged.
            m_Return = m_Input

        Else


            Dim m_length As Integer = m_Input.Length - m_MaxLength
            Dim m_PageName_Left As String = Nothing
            ' The input must contain a '/'. Otherwise LastIndexOf returns -1, Substring throws,
            ' and the calling report returns 1.
            Dim m_PageName_Right As String = m_Input.Substring(m_Input.LastIndexOf("/"))

            'Process if m_PageName_Right is less than the max length
            If m_PageName_Right.Length <= m_MaxLength Then

                'set m_index
                Dim m_index As Integer = m_Input.IndexOf("/", 1)

                'Calculate the Left Side
                m_PageName_Left = m_Input.Substring(0, m_index)

                ' Grows the left part one path segment at a time while left plus right still fit.
                ' With a limit of 30, "/shop/men/shoes/running/trail-shoe-x.aspx" becomes
                ' "/shop/men/shoes/.../trail-shoe-x.aspx".
                If m_PageName_Left.Length + m_PageName_Right.Length <= m_MaxLength Then

                    'Process further to center eclipse it
                    'Loop First PageName_Left
                    Do While m_PageName_Left.Length + m_PageName_Right.Length <= m_MaxLength
                        'Add additional left characters
                        m_index = m_Input.IndexOf("/", m_index + 1)
                        ' The loop stops before the last '/' is reached, because the left part up
                        ' to it plus the right part would be the whole input, which is longer than
                        ' the limit.
                        m_PageName_Left = m_Input.Substring(0, m_index)

                    Loop
                    'Set the final
                    m_Return = m_PageName_Left & "/..." & m_PageName_Right


                Else

                    ' The first segment alone is already too long to grow. With a limit of 25,
                    ' "/catalogue/x/item-page-long.aspx" becomes
                    ' "/catalogue.../item-page-long.aspx".
                    m_Return = m_PageName_Left & "..." & m_PageName_Right

                End If

            ElseIf (m_PageName_Right.Length >= m_MaxLength) Then

                'm_PageName_Right length & the max length are equal or m_PageName_Right length greater in size

                m_Return = "..." & Right(m_PageName_Right, m_MaxLength - 4)

            Else

                m_Return = m_PageName_Right

            End If

        End If


        Return m_Return

    End Function

    ''' <returns>Unknown Notes Handler</returns>
    ''' <remarks>Series of Error Handlers to catch errors anf failures</remarks>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    ''' <returns>Unknown Node Attributes Handler</returns>
    ''' <remarks>Series of Error Handlers to catch errors anf failures</remarks>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        ' The attribute is read but nothing is done with it. Unknown attributes, like unknown
        ' nodes, do not stop deserialisation.
        Dim attr As XmlAttribute = e.Attr
    End Sub

End Class 'End of HKB_Keyword_Report_RawKeywords class

#End Region


#Region "Landings Backlinks report"
''' <summary>
''' Reads BackLink.xml and reports backlinks whose DateLanded falls on or after midnight seven days
''' ago.
''' </summary>
Public Class HKB_Landings_Backlinks_Report
    Public Sub New()

    End Sub

#Region "Current Day Landing Report"


    ''' <returns>Integer</returns>
    Public Function get_Report_Website_Backlinks_Count() As Integer
        'Reset the Count
        Dim m_Count As Integer = 0
        ' Any failure, including a missing file, leaves the count at 0.
        Dim m_XMLStream As StreamReader = Nothing

        Try
            Dim m_DataSerialPath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")

            'Instantiate an XML Serializer to capture the State management
            Dim reader As New XmlSerializer(GetType(HKB_BackLink))

            'Attach Handler to Catch Unknown Nodes
            AddHandler reader.UnknownNode, AddressOf serializer_UnknownNode
            'Attach Handler to Catch Unknown Attributes
            AddHandler reader.UnknownAttribute, AddressOf serializer_UnknownAttribute

            m_XMLStream = New StreamReader(m_DataSerialPath)

            'Set the serializer
            Dim xmlDocument_HKB_BackLink As HKB_BackLink = Nothing
            xmlDocument_HKB_BackLink = New HKB_BackLink
            xmlDocument_HKB_BackLink = DirectCast(reader.Deserialize(m_XMLStream), HKB_BackLink)

            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If

            'get the total number of Records to process
            Dim m_Backlink_Record_Count As Integer = 0
            Dim xmlDocument_HKB_BackLinkBackLink_Record() As HKB_BackLinkBackLink_Record
            xmlDocument_HKB_BackLinkBackLink_Record = xmlDocument_HKB_BackLink.BackLink_Record
            m_Backlink_Record_Count = xmlDocument_HKB_BackLinkBackLink_Record.GetLength(0)

            'Get the Current date & the date a week ago
            Dim m_CurrentDate As Date = DateTime.Now.ToString("yyyy-MM-dd")
            ' The date string converts back to today at midnight, so the window starts at midnight
            ' seven days earlier. Run on the 15th, it covers the 8th through today, eight calendar
            ' days.
            Dim m_PreviousDate As Date = DateAdd(DateInterval.Day, -7, m_CurrentDate)
            'SET The target dates
            Dim m_dateSpan As TimeSpan = m_CurrentDate - m_PreviousDate

            'hold the result
            Dim i1 As Integer
            For i1 = 0 To m_Backlink_Record_Count - 1
                ' This filter must stay identical to the one in create_Report_Website_Backlinks,
                ' so that the count matches the number of rows written.
                If xmlDocument_HKB_BackLinkBackLink_Record(i1).DateLanded >= m_PreviousDate Then
                    'Valid Records for displaying
                    m_Count += 1
                End If
            Next
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If
            xmlDocument_HKB_BackLink = Nothing

        Catch ex As Exception
            'ERROR Handler Cleanup -----------------------------------------
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If
        End Try

        Return m_Count

    End Function 'end of Landings Backlinks report

    ''' <returns>structure of backlinks</returns>
    Public Function create_Report_Website_Backlinks(ByRef bLs() As structure_Backlinks, ByVal p_Count As Integer, ByVal p_DomainName As String) As Integer
        'SET THE REPORTING STATUS
        Dim m_Return As Integer = 2
        'SET THE LOG FILE PATH STRING
        Dim m_DataSerialPath As String = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")
        'SET THE STREAM READER INSTANCE
        Dim m_XMLStream As StreamReader = Nothing

        Try
            'Instantiate an XML Serializer to capture the State management
            Dim reader As New XmlSerializer(GetType(HKB_BackLink))

            'Attach Handler to Catch Unknown Nodes
            AddHandler reader.UnknownNode, AddressOf serializer_UnknownNode
            'Attach Handler to Catch Unknown Attributes
            AddHandler reader.UnknownAttribute, AddressOf serializer_UnknownAttribute

            ' Any exception in this block is swallowed and reported only through the return value.
            m_XMLStream = New StreamReader(m_DataSerialPath)

            'Set the serializer
            Dim xmlDocument_HKB_BackLink As New HKB_BackLink
            xmlDocument_HKB_BackLink = DirectCast(reader.Deserialize(m_XMLStream), HKB_BackLink)

            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If

            'get the total number of Records to process
            Dim m_Backlink_Record_Count As Integer = 0
            Dim xmlDocument_HKB_BackLinkBackLink_Record() As HKB_BackLinkBackLink_Record
            xmlDocument_HKB_BackLinkBackLink_Record = xmlDocument_HKB_BackLink.BackLink_Record
            m_Backlink_Record_Count = xmlDocument_HKB_BackLinkBackLink_Record.GetLength(0)

            'Get the Current date & the date a week ago
            Dim m_CurrentDate As Date = DateTime.Now.ToString("yyyy-MM-dd")
            Dim m_PreviousDate As Date = DateAdd(DateInterval.Day, -7, m_CurrentDate)
            'SET The target dates
            Dim m_dateSpan As TimeSpan = m_CurrentDate - m_PreviousDate

            'hold the result
            Dim m_ValidRecordCount As Integer = 0
            Dim i1 As Integer
            For i1 = 0 To m_Backlink_Record_Count - 1
                ' Same date window as get_Report_Website_Backlinks_Count. bLs needs at least as
                ' many slots as records that pass it. An overflow is caught and returns 1.
                If xmlDocument_HKB_BackLinkBackLink_Record(i1).DateLanded >= m_PreviousDate Then

                    'Valid Records for displaying


                    'intermediate signals
                    Dim m_landingPage As String = Nothing

                    ' Same landing-page normalisation as the keyword report, so pages read alike
                    ' in both reports.
                    Dim m_index As Integer = xmlDocument_HKB_BackLinkBackLink_Record(i1).LandingPage.IndexOf("?")
                    If m_index > 0 Then

                        m_landingPage = xmlDocument_HKB_BackLinkBackLink_Record(i1).LandingPage.Substring(0, m_index).ToLower()

                    Else

                        m_landingPage = xmlDocument_HKB_BackLinkBackLink_Record(i1).LandingPage.ToLower()

                    End If
                    m_landingPage = Regex.Replace(m_landingPage, "http://", "", RegexOptions.IgnoreCase)
                    m_landingPage = Regex.Replace(m_landingPage, "https://", "", RegexOptions.IgnoreCase)
                    m_index = m_landingPage.IndexOf("/")
                    If m_index > 1 Then

                        m_landingPage = m_landingPage.Substring(m_index)

                    End If


                    'BEGIN POPULATING THE DATA FROM THE DOCUMENT SERIALIZER

                    bLs(m_ValidRecordCount) = New structure_Backlinks
                    'APPEND THE DATA TO THE LIST
                    bLs(m_ValidRecordCount).LandingPage = m_landingPage
                    ' Source fields are copied as stored, without normalising.
                    bLs(m_ValidRecordCount).BackLink_Website = xmlDocument_HKB_BackLinkBackLink_Record(i1).BackLink_Website
                    bLs(m_ValidRecordCount).Campaign = xmlDocument_HKB_BackLinkBackLink_Record(i1).Campaign
                    bLs(m_ValidRecordCount).DateLanded = xmlDocument_HKB_BackLinkBackLink_Record(i1).DateLanded
                    bLs(m_ValidRecordCount).TimeLanded = xmlDocument_HKB_BackLinkBackLink_Record(i1).TimeLanded
                    bLs(m_ValidRecordCount).SourceIPADdress = xmlDocument_HKB_BackLinkBackLink_Record(i1).IPAddress

                    bLs(m_ValidRecordCount).Referrer.raw_Referrer = xmlDocument_HKB_BackLinkBackLink_Record(i1).URL_Referrer
                    ' A Nothing referrer throws inside center_eclipse_Url, and the method returns
                    ' 1.
                    bLs(m_ValidRecordCount).Referrer.ecl_Refferer = center_eclipse_Url((xmlDocument_HKB_BackLinkBackLink_Record(i1).URL_Referrer), 80)

                    ' Matching records are packed from slot 0 in file order. Skipped records leave
                    ' no gaps.
                    m_ValidRecordCount += 1

                End If
            Next

            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If

            m_Return = 0

        Catch ex As Exception
            'ERROR Handler Cleanup -----------------------------------------
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Close()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream.Dispose()
            End If
            If Not m_XMLStream Is Nothing Then
                m_XMLStream = Nothing
            End If

            m_Return = 1

        End Try

        ' Returns 1 if anything in the try block threw, and 0 when it completes.
        Return m_Return

    End Function 'end of create_Landing_Backlinks

    ''' <returns>String</returns>
    ''' <remarks>Center Eclipse any given URL</remarks>
    Private Function center_eclipse_Url(ByVal m_Input As String, ByVal m_MaxLength As Integer) As String

        ' The result is the URL up to any '?', not a URL shortened to a length limit.
        Dim m_Return As String = Nothing
        Dim m_Length As Integer = m_Input.Length
        Dim m_URL_SECTION_Left As String = Nothing
        Dim m_URL_SECTION_Right As String = Nothing
        Dim m_Index As Integer = m_Input.IndexOf("?")


        If m_Index > 0 Then
            'Meant for GET Variables passed through QS

            'SPLIT QS AND PAGE NAME
            m_URL_SECTION_Left = m_Input.Substring(0, m_Index)
            m_URL_SECTION_Right = m_Input.Substring(m_Index)
        Else
            m_URL_SECTION_Left = m_Input.ToLower
        End If

        'SET THE RETURN VALUE WITH THE VALUE OF THE CLEANED URL PAGE
        m_Return = m_URL_SECTION_Left

        Return m_Return

    End Function 'end of center_eclipse_Url

#End Region
#Region "Unknown Handlers"
    ''' <returns>Unknown Notes Handler</returns>
    ''' <remarks>Series of Error Handlers to catch errors anf failures</remarks>
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    ''' <returns>Unknown Node Attributes Handler</returns>
    ''' <remarks>Series of Error Handlers to catch errors anf failures</remarks>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
#End Region

End Class 'end of class

#End Region

#End Region 'End of structures and classes for reports

End Namespace
