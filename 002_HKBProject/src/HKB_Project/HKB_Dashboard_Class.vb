Namespace HKB_Project
''' <summary>
''' Today's counts for the dashboard, read from the XML files in ~/App_Data/HKB. A file that cannot
''' be read counts 0.
''' </summary>
Public Class HKB_Dashboard_Class

    ''' <summary>
    ''' Today's search engine landings that carried no keyword.
    ''' </summary>
    Public Function get_Todays_DirectURL_Search_Count() As Integer
        Return get_Todays_Landings().FindAll(Function(x) String.IsNullOrEmpty(x.Keyword_String)).Count
    End Function

    ''' <summary>
    ''' Today's search engine landings that carried keywords.
    ''' </summary>
    Public Function get_Todays_Organic_Search_Count() As Integer
        Return get_Todays_Landings().FindAll(Function(x) Not String.IsNullOrEmpty(x.Keyword_String)).Count
    End Function

    Public Function get_Todays_PayPerClick_Count() As Integer
        Return New HKB_Dashboard_Report_PayPerClick_1Day().get_Report_Website_PayPerClicks_Count()
    End Function

    Public Function get_Todays_Backlinks_Count() As Integer
        Return New HKB_Dashboard_Report_Backlinks_1Day().get_Report_Website_Backlinks_Count()
    End Function

    ''' <summary>
    ''' Today's entries of SearchBotJournel.xml.
    ''' </summary>
    Public Function get_Todays_Crawler_Visits_Count() As Integer
        Return get_Todays_Crawler_Visits().Count
    End Function

    ''' <summary>
    ''' The distinct pages that crawlers visited today.
    ''' </summary>
    Public Function Get_Todays_Crawler_Page_Count() As Integer
        Dim pages As New List(Of String)
        For Each visit As SearchBot_JournelSearchBot_Record In get_Todays_Crawler_Visits()
            If Not pages.Contains(visit.Landing_Page) Then pages.Add(visit.Landing_Page)
        Next
        Return pages.Count
    End Function

    Friend Shared Function get_Todays_Landings() As List(Of LandingJournelDataLandingJournel)
        Return HKB_Landings_Charts_Class.read_Records(Of LandingJournelData, LandingJournelDataLandingJournel)("LandingJournel.xml", Function(f) f.LandingJournel).FindAll(Function(x) x.Date.Date = Date.Today)
    End Function

    Friend Shared Function get_Todays_Crawler_Visits() As List(Of SearchBot_JournelSearchBot_Record)
        Return HKB_Landings_Charts_Class.read_Records(Of SearchBot_Journel, SearchBot_JournelSearchBot_Record)("SearchBotJournel.xml", Function(f) f.SearchBot_Record).FindAll(Function(x) x.Visit_Date.Date = Date.Today)
    End Function

End Class
End Namespace
