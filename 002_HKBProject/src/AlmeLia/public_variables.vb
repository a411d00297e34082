' Declares plain value-type records for landing, pay-per-click, backlink, crawler, page-statistics
' and Rampart report rows. Several line up closely with the XML record classes, with some counts
' held as Integer here where the XML classes keep text. Because they are structures, they copy on
' assignment. Their String and array fields are references, however, so a copied structure still
' shares any array it holds. Look-alike structures, such as the per-engine crawler ones and the
' Dashboard ones, are distinct types and cannot be assigned to one another.
Namespace AlmeLia
''' <summary>
''' Covers the fields of LandingRecordDataLandingRecord and adds a source IP address and a nested
''' raw-data structure. A default instance has Nothing strings, zero counts and the minimum Date.
''' </summary>
Public Structure structure_Landings
    Public m_LandingPage As String
    Public m_SearchEngine As String
    Public m_Keyword As String
    Public m_DateLanded As Date
    ''' <summary>
    ''' Day and time of day live in separate Date fields, matching the split xsd:date and xsd:time
    ''' elements of the landing XML.
    ''' </summary>
    Public m_TimeLanded As Date
    Public m_LandingCount As Integer
    Public m_PageIndex As Integer
    Public m_SourceIPAddress As String

    ''' <summary>
    ''' This nested structure is copied together with structure_Landings, so changing m_RawData on a
    ''' copy leaves the original untouched.
    ''' </summary>
    Public m_RawData As structure_Filtered_RawData

End Structure

Public Structure structure_Keyword_Report_RawData
    Public m_landingPage As String
    Public m_landingPage_Eclipsed As String
    Public m_keywordData As String
End Structure



''' <summary>
''' Holds the same landing facts as structure_Landings in a flatter form: raw_Data is one String
''' rather than a structure_Filtered_RawData.
''' </summary>
Public Structure structure_Keyword_Journal_7Day
    Public pageName As String
    Public keyword_String As String
    Public landingDate As Date
    Public landingCount As Integer
    Public landingTime As Date
    Public searchEngineName As String
    Public raw_Data As String
    Public searchEngineIndex As Integer
    Public sourceIPAddress As String
End Structure

Public Structure structure_PayPerClicks
    Public SearchEngine As String
    Public Campaign As String
    Public LandingPage As String
    Public DateLanded As Date
    Public TimeLanded As Date
    Public SourceIPAddress As String
    ''' <summary>
    ''' Held by value, so each pay-per-click row carries its own copy of the referrer fields.
    ''' </summary>
    Public Referrer As stucture_PayPerClicks_URL_Referer
End Structure

Public Structure structure_Backlinks
    Public BackLink_Website As String
    Public Campaign As String
    Public LandingPage As String
    Public DateLanded As Date
    Public TimeLanded As Date
    Public SourceIPADdress As String
    Public Referrer As stucture_Backlinks_URL_Referer

End Structure

Public Structure structure_CrawlerStatisitcs

    Public Bot_Name As String
    Public Bot_NameVersion As String
    Public Bot_Version As String
    Public Bot_HelpUrl As String
    ''' <summary>
    ''' An Integer here, while SearchBot_Record_DataSearchbot_Record keeps TotalCount as text typed
    ''' xsd:integer, so values crossing between them are converted.
    ''' </summary>
    Public Bot_TotalCount As Integer
    Public Bot_Frequency As String
    ''' <summary>
    ''' An array of structures. A copy of structure_CrawlerStatisitcs shares this array, and an
    ''' element changes only through Bot_VisitData(i).Field, because a For Each variable or a local
    ''' receives a copy of the element.
    ''' </summary>
    Public Bot_VisitData() As structure_CrawlerStatisitcs_VisitData

End Structure

''' <summary>
''' Matches SearchBot_JournelSearchBot_Record field by field except that it has no creation date.
''' </summary>
Public Structure structure_CrawlerStatisitcs_7Day

    Public BotName As String
    Public BotNameVersion As String
    Public BotVersion As String
    Public BotHelpUrl As String
    Public VisitDate As Date
    Public VisitTime As Date
    Public LandingPage As String
    Public RawData As String
    Public SourceIPAddress As String

End Structure

Public Structure structure_CrawlerStatisitcs_VisitData

    Public LandingPage As String
    Public RawData As String
    ''' <summary>
    ''' PageCount is an Integer here but text in SearchBot_Record_DataSearchbot_RecordBot_VisitData.
    ''' </summary>
    Public PageCount As Integer
    Public SourceIPAddress As String
    Public VisitDate As Date
    Public VisitTime As Date

End Structure

''' <summary>
''' Has the same layout as structure_CrawlerStatisitcs but is a separate type with its own
''' visit-data element type. Data moves between the generic and per-engine forms only by copying
''' each field.
''' </summary>
Public Structure structure_CrawlerStatisitcs_Google

    Public Bot_Name As String
    Public Bot_NameVersion As String
    Public Bot_Version As String
    Public Bot_HelpUrl As String
    Public Bot_TotalCount As Integer
    Public Bot_Frequency As String
    Public Bot_VisitData() As structure_CrawlerStatisitcs_Google_VisitData

End Structure

Public Structure structure_CrawlerStatisitcs_Google_VisitData

    Public LandingPage As String
    Public RawData As String
    Public PageCount As Integer
    Public SourceIPAddress As String
    Public VisitDate As Date
    Public VisitTime As Date

End Structure

''' <summary>
''' Follows the same pattern as the Google pair, and like it cannot be assigned to or from the
''' generic crawler structure.
''' </summary>
Public Structure structure_CrawlerStatisitcs_Yahoo

    Public Bot_Name As String
    Public Bot_NameVersion As String
    Public Bot_Version As String
    Public Bot_HelpUrl As String
    Public Bot_TotalCount As Integer
    Public Bot_Frequency As String
    Public Bot_VisitData() As structure_CrawlerStatisitcs_Yahoo_VisitData

End Structure

Public Structure structure_CrawlerStatisitcs_Yahoo_VisitData

    Public LandingPage As String
    Public RawData As String
    Public PageCount As Integer
    Public SourceIPAddress As String
    Public VisitDate As Date
    Public VisitTime As Date

End Structure

Public Structure structure_CrawlerStatisitcs_Bing

    Public Bot_Name As String
    Public Bot_NameVersion As String
    Public Bot_Version As String
    Public Bot_HelpUrl As String
    Public Bot_TotalCount As Integer
    Public Bot_Frequency As String
    Public Bot_VisitData() As structure_CrawlerStatisitcs_Bing_VisitData

End Structure

Public Structure structure_CrawlerStatisitcs_Bing_VisitData

    Public LandingPage As String
    Public RawData As String
    Public PageCount As Integer
    Public SourceIPAddress As String
    Public VisitDate As Date
    Public VisitTime As Date

End Structure

Public Structure structure_CrawlerStatisitcs_Ask

    Public Bot_Name As String
    Public Bot_NameVersion As String
    Public Bot_Version As String
    Public Bot_HelpUrl As String
    Public Bot_TotalCount As Integer
    Public Bot_Frequency As String
    Public Bot_VisitData() As structure_CrawlerStatisitcs_Ask_VisitData

End Structure

Public Structure structure_CrawlerStatisitcs_Ask_VisitData

    Public LandingPage As String
    Public RawData As String
    Public PageCount As Integer
    Public SourceIPAddress As String
    Public VisitDate As Date
    Public VisitTime As Date

End Structure

''' <summary>
''' Has the four fields of stucture_Backlinks_URL_Referer plus filtered and keywords. The two types
''' are not interchangeable, even for their shared fields.
''' </summary>
Public Structure stucture_PayPerClicks_URL_Referer

    Public raw_Referrer As String
    Public ecl_Refferer As String
    Public filtered As String
    Public q As String
    Public adUrl As String
    Public keywords As String

End Structure

Public Structure stucture_Backlinks_URL_Referer

    Public raw_Referrer As String
    Public ecl_Refferer As String
    Public q As String
    Public adUrl As String

End Structure

''' <summary>
''' Three String fields kept side by side with no link between them, so setting one does not update
''' the others.
''' </summary>
Public Structure structure_Filtered_RawData

    Public m_RawData As String
    Public m_RawData_Filtered As String
    Public m_RawData_Eclipsed As String

End Structure

Public Structure structure_SiteClickThroughs
    Public pageRecord As String
    Public pageLandingCount As Integer
    Public pageBounceCount As Integer
    Public pageViewCount As Integer
End Structure

Public Structure structure_directPageLandings
    Public pageRecord As String
    Public pageKeyword As String
    Public pageRecord_Count As Integer
End Structure

''' <summary>
''' Extends the three counts of structure_SiteClickThroughs with pageBounceRate. Because it is an
''' Integer, a fractional rate cannot be stored: 1 bounce in 3 landings, 33.3 percent, must become
''' 33 before it fits.
''' </summary>
Public Structure structure_pageBounceRate
    Public pageRecord As String
    Public pageLandingCount As Integer
    Public pageBounceCount As Integer
    Public pageViewCount As Integer
    Public pageBounceRate As Integer
End Structure

Public Structure structure_Rampart_Report_Journel_7Day
    Public m_AgentName As String
    Public m_RawData_Encoded As String
    Public m_SIPA As String
    Public m_Country As String
    Public m_Type As String
    Public m_Notes As String
    Public m_Date As Date
    Public m_Time As Date
End Structure


''' <summary>
''' m_Count is an Integer while RampartDataRampartRecord keeps Count as text, so moving a count
''' between them needs a conversion.
''' </summary>
Public Structure structure_Rampart_Report_AttackCount
    Public m_AgentName As String
    Public m_SIPA As String
    Public m_Country As String
    Public m_Type As String
    Public m_Notes As String
    Public m_Date As Date
    Public m_Time As Date
    Public m_Frequency As String
    Public m_Count As Integer
End Structure

Public Structure structure_Rampart_Report_Blacklist
    Public m_Country As String
    Public m_AgentName As String
    Public m_Type As String
    Public m_IPAddress As String
    Public m_Notes As String
End Structure

''' <summary>
''' Repeats the layout of structure_Landings with its own raw-data structure type. The two cannot be
''' assigned to each other, so moving a row between them means copying each field.
''' </summary>
Public Structure structure_Dashboard_Landings_1Day
    Public m_LandingPage As String
    Public m_SearchEngine As String
    Public m_Keyword As String
    Public m_DateLanded As Date
    Public m_TimeLanded As Date
    Public m_LandingCount As Integer
    Public m_PageIndex As Integer
    Public m_SourceIPAddress As String

    Public m_RawData As structure_Dashboard_Landings_Filtered_RawData
End Structure

Public Structure structure_Dashboard_Landings_Filtered_RawData
    Public m_RawData As String
    Public m_RawData_Filtered As String
    Public m_RawData_Eclipsed As String
End Structure

Public Structure structure_Dashboard_PayPerClicks_1Day
    Public SearchEngine As String
    Public Campaign As String
    Public LandingPage As String
    Public DateLanded As Date
    Public TimeLanded As Date
    Public SourceIPAddress As String
    Public Referrer As stucture_Dashboard_PayPerClicks_URL_Referer_1Day

End Structure

Public Structure stucture_Dashboard_PayPerClicks_URL_Referer_1Day

    Public raw_Referrer As String
    Public ecl_Refferer As String
    Public filtered As String
    Public q As String
    Public adUrl As String
    Public keywords As String

End Structure

Public Structure structure_Dashboard_Backlinks_1Day
    Public BackLink_Website As String
    Public Campaign As String
    Public LandingPage As String
    Public DateLanded As Date
    Public TimeLanded As Date
    Public SourceIPADdress As String
    Public Referrer As stucture_Dashboard_Backlinks_URL_Referer_1Day
End Structure

Public Structure stucture_Dashboard_Backlinks_URL_Referer_1Day
    Public raw_Referrer As String
    Public ecl_Refferer As String
    Public q As String
    Public adUrl As String
End Structure


''' <summary>
''' SearchEngine_Count is an Integer, so a total it holds can reach at most 2,147,483,647.
''' </summary>
Public Structure structure_Crawlers_Graph_TotalVisits
    Public SearchEngine_Name As String
    Public SearchEngine_Count As Integer
End Structure

End Namespace
