' Builds and reads a set of XML files that track web crawler visits, and reports on the site's
' robots.txt and sitemap.xml. CheckForFilesAndFolders first creates the folder tree, then probes
' each tracking file with a private Does_ check and writes a seed document through XmlSerializer
' only when that file is absent, so a file that already exists is left as it is. The Get_ and
' Read_ members work on the same paths, which each member maps from its own literal, and return
' file metadata, raw text or totals worked out from deserialized data. Most members catch their
' own exceptions, write them to a text log through Record_CrawlerClass_Error and return a default
' value instead. Get_CrawlerCount and Get_CrawlerPageVisits swallow their errors without logging
' them.
Imports System.IO
Imports System.Xml.Serialization

Namespace HKB_Project.cyneVik
''' <summary>
''' Creates, sizes and reads the crawler-tracking files. Every path goes through
''' HttpContext.Current.Server.MapPath, so each member must run inside an ASP.NET request; outside
''' one, HttpContext.Current is Nothing and the call throws. Data files live under ~/App_Data/HKB
''' and this class's error log lives under ~/cyneVik/HKB/logs.
''' </summary>
Public Class HKB_Crawlers_Class

    ''' <summary>
    ''' Entry point for setting up storage: folders first, then the five tracking files in a fixed
    ''' order. Each file is checked and seeded on its own, so one missing file is rebuilt without
    ''' touching the other four. Running it again on a complete setup only performs existence checks
    ''' and writes nothing. The Make_ methods catch and log their own errors, so a failed seed does
    ''' not stop the remaining files from being checked.
    ''' </summary>
    Public Function CheckForFilesAndFolders() As Boolean
        ' The folders have to exist before any seed file is written. The seed files go into
        ' App_Data/HKB and failures are logged under cyneVik/HKB/logs. If either folder is
        ' missing, StreamWriter throws DirectoryNotFoundException, and the attempt to log that
        ' error fails too and is dropped silently.
        Call DoesFoldersExist()

        ' Reused for every probe below and overwritten by each Does_ call, so at any point it
        ' reflects only the most recent file check, not the state of all files together.
        Dim _answer As Boolean = True

        '  Does SearBotRecord.xml exist, create it...
        _answer = Does_SearchBotRecord_XMLExist()
        ' A False result means FileInfo.Exists reported no file. That also happens when the path
        ' cannot be checked, for example when access is denied, so this branch can attempt to
        ' write a file that is really present but unreadable.
        If _answer = False Then
            Make_SearchBotRecord_XMLFile()
            ' Set to True after the Make_ call returns, whether or not the write succeeded,
            ' because the Make_ methods report failure only through the log.
            _answer = True
        End If

        '  Does SearBotJournel.xml exist, create it...
        _answer = Does_SearchBotJournel_XMLExist()
        ' The journal seed holds a single visit record. Get_CrawlerPageVisits reads this file and
        ' counts its distinct landing pages.
        If _answer = False Then
            Make_SearchBotJournel_XMLFile()
            _answer = True
        End If

        '  Does CrawlerAgentRecord.xml exist, create it...
        _answer = Does_CrawlerAgentRecord_XMLExist()
        ' Same probe-then-seed pattern. The agent record file starts with one entry.
        If _answer = False Then
            Make_CrawlerAgent_XMLFile()
            _answer = True
        End If

        '  Does CrawlerBlacklist.xml exist, create it...
        _answer = Does_CrawlerBlacklist_XMLExist()
        ' The blacklist seed is the largest fixed data set written here. An existing blacklist,
        ' including any entries added later, is never replaced by this check.
        If _answer = False Then
            Make_CrawlerBlackList_XMLFile()
            _answer = True
        End If

        '  Does CrawlerCont.xml exist, create it...
        _answer = Does_CrawlerCount_XMLExist()
        ' The count file is the one Get_CrawlerCount sums. Seeding it here means a first call to
        ' that reader finds a file instead of failing and returning 0.
        If _answer = False Then
            Make_CrawlerCount_XMLFile()
            _answer = True
        End If
    End Function

    ''' <summary>
    ''' Creates six folders under the application root when they are missing: two under App_Data for
    ''' data and four under cyneVik for the log and image areas. Existing folders are left alone.
    ''' The Boolean return value is never assigned, so callers learn nothing from it, and
    ''' CheckForFilesAndFolders ignores it.
    ''' </summary>
    Private Function DoesFoldersExist() As Boolean
        '  DESCRIPTION:
        '      Make sure the data, log and image folders are present in the FileSystem...
        '
        Dim exists As Boolean = False
        Dim sFileName As String = Nothing
        ' MapPath turns the virtual path into a physical folder under the application root. Only
        ' after that does DirectoryInfo test the disk.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data")
        Dim objDirectory0 As DirectoryInfo = New DirectoryInfo(sFileName)
        ' The empty Then branch makes creation happen only on the Else path, when the folder is
        ' absent.
        If (objDirectory0.Exists) Then
        Else
            ' Directory.CreateDirectory also creates any missing parent folders and does nothing
            ' if the folder already exists, so the parent-before-child order below is tidy rather
            ' than required.
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' The folder that holds all five tracking XML files. Every Make_ method writes here, so it
        ' must exist before any StreamWriter opens a file inside it.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB")
        Dim objDirectory1 As DirectoryInfo = New DirectoryInfo(sFileName)
        If (objDirectory1.Exists) Then
        Else
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' Parent of the HKB log and image folders created next.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik")
        Dim objDirectory2 As DirectoryInfo = New DirectoryInfo(sFileName)
        If (objDirectory2.Exists) Then
        Else
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' Middle level of the cyneVik tree. The logs and images folders below are placed inside
        ' it.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
        Dim objDirectory3 As DirectoryInfo = New DirectoryInfo(sFileName)
        If (objDirectory3.Exists) Then
        Else
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' The error log written by Record_CrawlerClass_Error lives in this folder. Because
        ' StreamWriter does not create folders, logging can only work once this exists.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs")
        Dim objDirectory4 As DirectoryInfo = New DirectoryInfo(sFileName)
        If (objDirectory4.Exists) Then
        Else
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' Created here, but no member of this class reads or writes anything in the images folder.
        sFileName = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
        Dim objDirectory5 As DirectoryInfo = New DirectoryInfo(sFileName)
        If (objDirectory5.Exists) Then
        Else
            Dim objDirectoryInfo As DirectoryInfo = System.IO.Directory.CreateDirectory(sFileName)
            objDirectoryInfo = Nothing
        End If

        ' Clearing the locals only drops references. DirectoryInfo holds no open handles, so this
        ' releases nothing else.
        objDirectory0 = Nothing
        objDirectory1 = Nothing
        objDirectory2 = Nothing
        objDirectory3 = Nothing
        objDirectory4 = Nothing
        objDirectory5 = Nothing

    End Function

    ''' <summary>
    ''' Reports whether robots.txt exists in the site root. If MapPath or FileInfo throws, the error
    ''' is logged and execution falls out of the Try, so the function returns the Boolean default,
    ''' False.
    ''' </summary>
    Public Function Does_Robots_Exist() As Boolean
        Try
            Dim result As Boolean = False
            Dim strColorListXMLFilePath As String = Nothing
            strColorListXMLFilePath = System.Web.HttpContext.Current.Server.MapPath("~/robots.txt")
            ' FileInfo reads nothing on construction. The file system is consulted when Exists is
            ' read.
            Dim ObjFileInfo As New FileInfo(strColorListXMLFilePath)
            ' Exists gives False instead of throwing for a missing file, an invalid path or a
            ' denied check, so False cannot tell those cases apart.
            If ObjFileInfo.Exists Then
                result = True
            Else
                result = False
            End If
            ObjFileInfo = Nothing
            Return result
        Catch ex As Exception
            ' After logging, control leaves the function with no Return, so the caller receives
            ' False, the same as for a missing file.
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Same check as Does_Robots_Exist, for sitemap.xml in the site root. On an exception it logs
    ''' and returns False.
    ''' </summary>
    Public Function Does_SiteMapXML_Exist() As Boolean
        Try
            Dim result As Boolean = False
            Dim strColorListXMLFilePath As String
            strColorListXMLFilePath = System.Web.HttpContext.Current.Server.MapPath("~/sitemap.xml")
            Dim ObjFileInfo As New FileInfo(strColorListXMLFilePath)
            If ObjFileInfo.Exists Then
                result = True
            Else
                result = False
            End If
            ObjFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ' XML Files for HKB Project Crawler Recordings...
    Private Function Does_SearchBotRecord_XMLExist() As Boolean
        '  DESCRIPTION:
        '      Checks to see if the SearchBotRecord XML file exists...
        '
        Dim objResult As Boolean = False
        ' Private probe used only by CheckForFilesAndFolders. It has no Try, so a failure in
        ' MapPath reaches that caller unhandled.
        Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
        Dim objFileInfo As New FileInfo(sXMLFile)
        If objFileInfo.Exists Then
            objResult = True
        Else
            objResult = False
        End If
        objFileInfo = Nothing
        Return objResult
    End Function

    ''' <summary>
    ''' Probe for the journal file. The file name keeps the Journel spelling, and every other member
    ''' that touches this file must use the same spelling to find it.
    ''' </summary>
    Private Function Does_SearchBotJournel_XMLExist() As Boolean
        '  DESCRIPTION:
        '      Checks to see if the SearchBotJournel XML file exists...
        '
        Dim objResult As Boolean = False
        Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
        Dim objFileInfo As New FileInfo(sXMLFile)
        If objFileInfo.Exists Then
            objResult = True
        Else
            objResult = False
        End If
        objFileInfo = Nothing
        Return objResult
    End Function

    ''' <summary>
    ''' Probe for the agent record file. Its result decides whether Make_CrawlerAgent_XMLFile runs.
    ''' </summary>
    Private Function Does_CrawlerAgentRecord_XMLExist() As Boolean
        '  DESCRIPTION:
        '      Checks to see if the CrawlerAgentRecord XML file exists...
        '
        Dim objResult As Boolean = False
        Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerAgentRecord.xml")
        Dim objFileInfo As New FileInfo(sXMLFile)
        If objFileInfo.Exists Then
            objResult = True
        Else
            objResult = False
        End If
        objFileInfo = Nothing
        Return objResult
    End Function

    ''' <summary>
    ''' Probe for the blacklist file. If it reports False for a present but unreadable file, the
    ''' seed write that follows will most likely fail and be logged.
    ''' </summary>
    Private Function Does_CrawlerBlacklist_XMLExist() As Boolean
        '  DESCRIPTION:
        '      Checks to see if the CrawlerBlacklist XML file exists...
        '
        Dim objResult As Boolean = False
        Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")
        Dim objFileInfo As New FileInfo(strFilename)
        If objFileInfo.Exists Then
            objResult = True
        Else
            objResult = False
        End If
        objFileInfo = Nothing
        Return objResult
    End Function
    ''' <summary>
    ''' Probe for the count file read by Get_CrawlerCount and Get_CrawlerCount_FileSize.
    ''' </summary>
    Private Function Does_CrawlerCount_XMLExist() As Boolean
        '  DESCRIPTION:
        '      Checks to see if the CrawlerCount XML file exists...
        '
        Dim objResult As Boolean = False
        Dim sXMLFile As String = Nothing
        sXMLFile = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")
        Dim objFileInfo As New FileInfo(sXMLFile)
        If objFileInfo.Exists Then
            objResult = True
        Else
            objResult = False
        End If
        objFileInfo = Nothing
        Return objResult
    End Function

    ''' <summary>
    ''' Builds the full bot record document in memory, 34 bot entries each with one visit entry, and
    ''' serializes it to SearchBotRecord.xml in one write. StreamWriter(path) creates the file or
    ''' truncates an existing one, which is why this runs only after Does_SearchBotRecord_XMLExist
    ''' has reported the file as absent.
    ''' </summary>
    Private Sub Make_SearchBotRecord_XMLFile()
        '  DESCRIPTION:
        '      Will construct the XMLdocument document for the SearchBotRecord record.
        '
        Dim objStreamWriter As StreamWriter = Nothing
        Try
            ' The formatted string is converted back to a Date on assignment, so _curdate holds
            ' today's date at midnight. Every seeded visit entry shares this value and the
            ' _curTime taken on the next line.
            Dim _curdate As Date = Date.Now.ToString("yyyy-MM-dd")
            Dim _curTime As Date = Date.Now.ToString("HH:mm:ss")
            Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
            '  Construct the Templates XML document, and save it...
            Dim _Searchbot_Colleciton As New SearchBot_Record_Data
            ' The version string is written into the document along with the records.
            _Searchbot_Colleciton.Version = "2.0.0"

            ' One visit object is filled and attached to a record, then replaced by a new instance
            ' before the next record. That replacement is what gives each record its own visit
            ' entry.
            Dim _BotVisitData As New SearchBot_Record_DataSearchbot_RecordBot_VisitData
            Dim _BotVisitData_Collection() As SearchBot_Record_DataSearchbot_RecordBot_VisitData = {_BotVisitData}

            '  Alexa:
            Dim _Alexa_Rec As New SearchBot_Record_DataSearchbot_Record
            ' Every record starts with TotalCount 0 and Frequency "N/A". Only its visit entry
            ' differs between the first record and the rest.
            With _Alexa_Rec
                .Bot_Name = "Alexa"
                .Bot_NameVersion = "Alexa"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.alexa.com/site/help/webmasters"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            ' The first record's visit is a worked sample: a raw user-agent string, a real source
            ' address and PageCount 1. All later records get an empty RawData, an all-zero address
            ' and PageCount 0.
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = "ia_archiver (+http://www.alexa.com/site/help/webmasters; crawler@alexa.com)"
            _BotVisitData.Source_IPAddress = "67.202.54.191"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 1
            ' The array literal wraps the single visit, so Bot_VisitData is a one-element array
            ' for this record.
            _Alexa_Rec.Bot_VisitData = {_BotVisitData}
            ' Without this fresh instance the next record would store a reference to the same
            ' object, and its assignments would overwrite the visit already attached to this
            ' record.
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' AOL:
            Dim _AOL_Rec As New SearchBot_Record_DataSearchbot_Record
            With _AOL_Rec
                .Bot_Name = "AOL"
                .Bot_NameVersion = "AOL"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.aol.com"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            ' Placeholder visit: root landing page, empty raw data, all-zero address and zero
            ' pages. It still carries the seed date and time.
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            ' Wraps this record's own visit object. The New on the next line keeps it from being
            ' shared with the record that follows.
            _AOL_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Ask:
            Dim _Ask_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Ask_Rec
                .Bot_Name = "Ask"
                .Bot_NameVersion = "Ask Jeeves/Teoma"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://about.ask.com/en/docs/about/webmasters.shtml"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Ask_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Baidu:
            Dim _Baidu_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Baidu_Rec
                .Bot_Name = "Baidu"
                .Bot_NameVersion = "BaiduSpider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.baidu.com/search/spider.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Baidu_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' cuil:
            Dim _cuil_Rec As New SearchBot_Record_DataSearchbot_Record
            With _cuil_Rec
                .Bot_Name = "cuil"
                .Bot_NameVersion = "Twiceler"
                .Bot_Version = "0.9"
                .Bot_HelpUrl = "http://www.cuil.com/twiceler/robot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _cuil_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Entireweb:
            Dim _Entireweb_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Entireweb_Rec
                .Bot_Name = "entireweb"
                .Bot_NameVersion = "Speedy Spider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.entireweb.com/about/search_tech/speedy_spider/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Entireweb_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Exalead:
            Dim _Exalead_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Exalead_Rec
                .Bot_Name = "Exalead"
                .Bot_NameVersion = "Exabot"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.exabot.com/go/robot"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Exalead_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Excite:
            Dim _Excite_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Excite_Rec
                .Bot_Name = "Excite"
                .Bot_NameVersion = "ArchiTextSpider"
                .Bot_Version = "2.0"
                .Bot_HelpUrl = "http://www.excite.com"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Excite_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Gigablast:
            Dim _Gigablast_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Gigablast_Rec
                .Bot_Name = "Gigablast"
                .Bot_NameVersion = "Gigabot"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.gigablast.com/spider.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Gigablast_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Google - Add Sense:
            Dim _Google_AddSense_Rec As New SearchBot_Record_DataSearchbot_Record
            ' Several consecutive records repeat the same Bot_Name and differ only in
            ' Bot_NameVersion. Any lookup that must find one specific record therefore needs
            ' Bot_NameVersion, not Bot_Name alone.
            With _Google_AddSense_Rec
                .Bot_Name = "Google"
                .Bot_NameVersion = "AdsBot-Google"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Google_AddSense_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Google - Google Image:
            Dim _Google_GoogleImage_Rec As New SearchBot_Record_DataSearchbot_Record
            ' Same Bot_Name, Bot_Version and help URL as the record above. Only Bot_NameVersion
            ' tells the two apart.
            With _Google_GoogleImage_Rec
                .Bot_Name = "Google"
                .Bot_NameVersion = "Google-Image"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Google_GoogleImage_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Google - GoogleBot Sitemaps:
            Dim _Google_Sitemaps_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Google_Sitemaps_Rec
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot-Sitemaps"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Google_Sitemaps_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Google - GoogleBot Mobile:
            Dim _Google_GoogleBotMobile_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Google_GoogleBotMobile_Rec
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot-Mobile"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Google_GoogleBotMobile_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Google - GoogleBot:
            Dim _Google_GoogleBot_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Google_GoogleBot_Rec
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Google_GoogleBot_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Bing - MSNBot:
            Dim _Bing_MSNBot_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Bing_MSNBot_Rec
                .Bot_Name = "Microsoft Bing"
                .Bot_NameVersion = "MSNBot"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Bing_MSNBot_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Bing - MSNBot Media:
            Dim _Bing_MSNBotMedia_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Bing_MSNBotMedia_Rec
                ' Unlike the grouped records above, this variant is told apart by Bot_Name as well
                ' as Bot_NameVersion.
                .Bot_Name = "Microsoft Bing Media"
                .Bot_NameVersion = "MSNBot-Media"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Bing_MSNBotMedia_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Bing - MSNBot Products:
            Dim _Bing_MSNBotProducts_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Bing_MSNBotProducts_Rec
                .Bot_Name = "Microsoft Bing Products"
                .Bot_NameVersion = "MSNBot-Products"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Bing_MSNBotProducts_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' SearchMe:
            Dim _SearchMe_Rec As New SearchBot_Record_DataSearchbot_Record
            With _SearchMe_Rec
                .Bot_Name = "SearchMe"
                .Bot_NameVersion = "Charlotte"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.searchme.com/support/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _SearchMe_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Shopwiki:
            Dim _Shopwiki_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Shopwiki_Rec
                .Bot_Name = "Shopwiki"
                .Bot_NameVersion = "ShopWiki"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.shopwiki.com/wiki/Help/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Shopwiki_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Sogou:
            Dim _Sogou_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Sogou_Rec
                .Bot_Name = "Sogou"
                .Bot_NameVersion = "Sogou Web Spider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.sogou.com/docs/help/webmasters.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Sogou_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Soso:
            Dim _Soso_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Soso_Rec
                .Bot_Name = "Soso"
                .Bot_NameVersion = "Sosospider"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://help.soso.com/webspider.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Soso_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - AdCrawler:
            Dim _Yahoo_AdCrawler_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_AdCrawler_Rec
                ' Another group of records sharing one Bot_Name begins here and runs through the
                ' records that follow, each told apart by Bot_NameVersion.
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo!-AdCrawler"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/yahoo_adcrawler"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_AdCrawler_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Yahoo! Slurp:
            Dim _Yahoo_YahooSlurp_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YahooSlurp_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! Slurp"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YahooSlurp_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Yahoo! DE Slurp:
            Dim _Yahoo_YahooDESlurp_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YahooDESlurp_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! DE Slurp"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YahooDESlurp_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Y!J-SRD:
            Dim _Yahoo_YjSrd_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YjSrd_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-SRD"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-27.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YjSrd_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Y!J-BSC:
            Dim _Yahoo_YjBsc_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YjBsc_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-BSC"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-15.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YjBsc_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Y!J-MBS:
            Dim _Yahoo_YjMbs_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YjMbs_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-MBS"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-15.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YjMbs_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Yahoo! Slurp China:
            Dim _Yahoo_SlurpChina_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_SlurpChina_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! Slurp China"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://misc.yahoo.com.cn/help.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_SlurpChina_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo - Yahoo SearchMonkey:
            Dim _Yahoo_SearchMonkey_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_SearchMonkey_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! SearchMonkey"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://developer.yahoo.com/searchmonkey/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_SearchMonkey_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo Blogs:
            Dim _Yahoo_YahooBlogs_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_YahooBlogs_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo-Blogs"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_YahooBlogs_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yahoo Web Seeker RSS:
            Dim _Yahoo_FeedSeeker_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yahoo_FeedSeeker_Rec
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "YahooFeedSeeker"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/yahoo_adcrawler"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yahoo_FeedSeeker_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' FAST:
            Dim _FAST_Rec As New SearchBot_Record_DataSearchbot_Record
            ' This record reuses a help URL that an earlier record also uses. Fields are not
            ' checked for uniqueness anywhere in this method.
            With _FAST_Rec
                .Bot_Name = "FAST"
                .Bot_NameVersion = "Verizon Superpages"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _FAST_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yandex:
            Dim _Yandex_Rec As New SearchBot_Record_DataSearchbot_Record
            With _Yandex_Rec
                .Bot_Name = "Yandex"
                .Bot_NameVersion = "Yandex"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.yandex.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _Yandex_Rec.Bot_VisitData = {_BotVisitData}
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Yandex Media:
            Dim _YandexImages_Rec As New SearchBot_Record_DataSearchbot_Record
            With _YandexImages_Rec
                .Bot_Name = "Yandex Media"
                .Bot_NameVersion = "YandexMedia"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.yandex.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            _BotVisitData.Landing_Page = "/"
            _BotVisitData.RawData = ""
            _BotVisitData.Source_IPAddress = "0.0.0.0"
            _BotVisitData.Visit_Date = _curdate
            _BotVisitData.Visit_Time = _curTime
            _BotVisitData.PageCount = 0
            _YandexImages_Rec.Bot_VisitData = {_BotVisitData}
            ' The last fresh visit object is created but never attached, because no record
            ' follows.
            _BotVisitData = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Put them all together...
            Dim _ArrayList(33) As SearchBot_Record_DataSearchbot_Record
            ' An upper bound of 33 gives 34 slots, indices 0 to 33, one for each record built
            ' above. The indices set the element order in the written XML.
            _ArrayList(0) = _Alexa_Rec
            _ArrayList(1) = _AOL_Rec
            _ArrayList(2) = _Ask_Rec
            _ArrayList(3) = _Baidu_Rec
            _ArrayList(4) = _cuil_Rec
            _ArrayList(5) = _Entireweb_Rec
            _ArrayList(6) = _Exalead_Rec
            _ArrayList(7) = _Excite_Rec
            _ArrayList(8) = _Gigablast_Rec
            _ArrayList(9) = _Google_AddSense_Rec
            _ArrayList(10) = _Google_GoogleImage_Rec
            _ArrayList(11) = _Google_Sitemaps_Rec
            _ArrayList(12) = _Google_GoogleBotMobile_Rec
            _ArrayList(13) = _Google_GoogleBot_Rec
            _ArrayList(14) = _Bing_MSNBot_Rec
            _ArrayList(15) = _Bing_MSNBotMedia_Rec
            _ArrayList(16) = _Bing_MSNBotProducts_Rec
            _ArrayList(17) = _SearchMe_Rec
            _ArrayList(18) = _Shopwiki_Rec
            _ArrayList(19) = _Sogou_Rec
            _ArrayList(20) = _Soso_Rec
            _ArrayList(21) = _Yahoo_AdCrawler_Rec
            _ArrayList(22) = _Yahoo_YahooSlurp_Rec
            _ArrayList(23) = _Yahoo_YahooDESlurp_Rec
            _ArrayList(24) = _Yahoo_YjSrd_Rec
            _ArrayList(25) = _Yahoo_YjBsc_Rec
            _ArrayList(26) = _Yahoo_YjMbs_Rec
            _ArrayList(27) = _Yahoo_SlurpChina_Rec
            _ArrayList(28) = _Yahoo_SearchMonkey_Rec
            _ArrayList(29) = _Yahoo_YahooBlogs_Rec
            _ArrayList(30) = _Yahoo_FeedSeeker_Rec
            _ArrayList(31) = _FAST_Rec
            _ArrayList(32) = _Yandex_Rec
            _ArrayList(33) = _YandexImages_Rec

            ' The whole array is attached at once. XmlSerializer writes one repeated element per
            ' array slot, so a slot left Nothing would produce no element for it.
            _Searchbot_Colleciton.Searchbot_Record = _ArrayList

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = Nothing
            ' A serializer is built for the root type on every call. Reading the file back
            ' elsewhere needs a serializer built for the same type.
            serializer = New XmlSerializer(GetType(SearchBot_Record_Data))
            ' Opens or truncates the target file. If the HKB folder is missing this throws
            ' DirectoryNotFoundException, which the Catch below logs.
            objStreamWriter = New StreamWriter(sXMLFile)
            ' Serialize writes the full document, XML declaration included, through the writer.
            ' Nothing is guaranteed to reach disk until the writer is closed next.
            serializer.Serialize(objStreamWriter, _Searchbot_Colleciton)
            ' Close flushes the buffered XML and releases the file. The Dispose and Nothing steps
            ' after it only guard the same object again.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
        Catch ex As Exception
            ' Releases a writer that was opened before the failure, so the half-written file is
            ' not left locked. The file keeps whatever was flushed, and later checks will see it
            ' as present.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
            ' Logging happens after the writer is released. If logging also fails,
            ' Record_CrawlerClass_Error swallows that second error.
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes the journal seed: one visit record with the current date and time, serialized to
    ''' SearchBotJournel.xml. Get_CrawlerPageVisits later reads this file and counts distinct
    ''' Landing_Page values, so a freshly seeded journal gives 1.
    ''' </summary>
    Private Sub Make_SearchBotJournel_XMLFile()
        '  DESCRIPTION:
        '      Will construct the XMLdocument document for the SearchBotJournel record.
        '
        Dim objStreamWriter As StreamWriter = Nothing
        Try
            Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")

            ' Journal root object. Its records use Bot_Name_Version and Bot_Help_Url, with
            ' underscores, not the Bot_NameVersion and Bot_HelpUrl fields of the bot record type.
            Dim _Searchbot_Journel As New SearchBot_Journel
            _Searchbot_Journel.Version = "2.0.0"

            Dim pJournel As New SearchBot_JournelSearchBot_Record
            pJournel.Bot_Name = "GoogleBot"
            pJournel.Bot_Name_Version = "GoogleBot"
            pJournel.Bot_Version = "2.1"
            pJournel.Bot_Help_Url = "http://www.google.com/bot.html"
            ' Date and time are stored from separately formatted strings, so the two parts come
            ' from two reads of the clock.
            pJournel.Visit_Date = Date.Now.ToString("yyyy-MM-dd")
            pJournel.Visit_Time = Date.Now.ToString("HH:mm:ss")
            ' The landing page here is the root path. Additional journal entries with the same
            ' path would not raise the distinct-page total.
            pJournel.Landing_Page = "/"
            pJournel.RawData = "mozilla/5.0 (compatible; googlebot/2.1; +http://www.google.com/bot.html)"
            pJournel.Source_IPAddress = "66.249.71.150"
            ' An upper bound of 0 gives exactly one slot for the single seed record.
            Dim FunctionArray(0) As SearchBot_JournelSearchBot_Record
            FunctionArray(0) = pJournel
            _Searchbot_Journel.SearchBot_Record = FunctionArray

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = Nothing
            ' Serializer for the journal root type. The reader in Get_CrawlerPageVisits builds one
            ' for the same type, so the two agree on the XML layout.
            serializer = New XmlSerializer(GetType(SearchBot_Journel))
            ' Creates or truncates the journal file, so this seed must not run when the file
            ' already holds recorded visits. CheckForFilesAndFolders ensures that by checking
            ' first.
            objStreamWriter = New StreamWriter(sXMLFile)
            serializer.Serialize(objStreamWriter, _Searchbot_Journel)
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
        Catch ex As Exception
            ' Release path on failure, as in the other Make_ methods, followed by logging the
            ' exception.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes CrawlerAgentRecord.xml holding one agent entry: a user-agent string paired with a
    ''' source address.
    ''' </summary>
    Private Sub Make_CrawlerAgent_XMLFile()
        '  DESCRIPTION:
        '      Will construct the XMLdocument document for the CrawlerAgent record.
        '
        Dim objStreamWriter As StreamWriter = Nothing
        Try
            Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerAgentRecord.xml")

            '  Construct the CrawlerAgent XML document, and save it...
            Dim _AgentRecord_Colleciton As New CrawlerAgentRecord
            _AgentRecord_Colleciton.Version = "2.0.0"

            ' The single seed item. Each item carries only an agent name and a source address.
            Dim _Agent_Record_Item As New CrawlerAgentRecordCrawlerAgentRecordData
            ' First Item:
            _Agent_Record_Item.AgentName = "msnbot/1.1+(+http://search.msn.com/msnbot.htm)"
            _Agent_Record_Item.Source_IPAddress = "65.55.211.138"

            ' An upper bound of 0 gives a one-element array for the single item.
            Dim _AgentListArray(0) As CrawlerAgentRecordCrawlerAgentRecordData
            _AgentListArray(0) = _Agent_Record_Item
            _AgentRecord_Colleciton.CrawlerAgentRecordData = _AgentListArray

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = Nothing
            ' Serializer for the agent record root type. The file is written once and then closed.
            serializer = New XmlSerializer(GetType(CrawlerAgentRecord))
            objStreamWriter = New StreamWriter(sXMLFile)
            serializer.Serialize(objStreamWriter, _AgentRecord_Colleciton)
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
        Catch ex As Exception
            ' On failure the writer is released before logging, the same order used by the other
            ' Make_ methods.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes CrawlerBlacklist.xml with 28 entries. Each entry pairs a user-agent string with a
    ''' source address, a country code, a category in Type and a free-text note. The list is fixed
    ''' in code, and the file is written only when it does not exist yet.
    ''' </summary>
    Private Sub Make_CrawlerBlackList_XMLFile()
        '  DESCRIPTION:
        '      Will construct the XMLdocument document for the CrawlerBlacklist record.
        '
        Dim objStreamWriter As StreamWriter = Nothing
        Try
            Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")

            '  Construct the Templates XML document, and save it...
            Dim _Crawler_Blacklist_Collection As New CrawlerBlacklistData
            _Crawler_Blacklist_Collection.Version = "2.0.0"

            ' Every entry sets the same five fields. Country holds a two-letter code and Type may
            ' list several categories separated by commas.
            Dim _Crawler_Blacklist_Record1 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            ' First Item:
            _Crawler_Blacklist_Record1.AgentName = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            _Crawler_Blacklist_Record1.Source_IPAddress = "91.205.124.9"
            _Crawler_Blacklist_Record1.Country = "RU"
            _Crawler_Blacklist_Record1.Type = "Email Harvester"
            _Crawler_Blacklist_Record1.Notes = "Unknown intent, but suspected to be a email harvester"

            ' This entry shares its source address with the previous one and differs in its agent
            ' string. Entries are not keyed by address.
            Dim _Crawler_Blacklist_Record2 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record2.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 1.1.4322) Babya Discoverer  8.0:"
            _Crawler_Blacklist_Record2.Source_IPAddress = "91.205.124.9"
            _Crawler_Blacklist_Record2.Country = "RU"
            _Crawler_Blacklist_Record2.Type = "Email Harvester"
            _Crawler_Blacklist_Record2.Notes = "Unknown intent, but suspected to be a email harvester"

            Dim _Crawler_Blacklist_Record3 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record3.AgentName = ".NET Framework Test Client"
            _Crawler_Blacklist_Record3.Source_IPAddress = "75.83.214.33"
            _Crawler_Blacklist_Record3.Country = "US"
            _Crawler_Blacklist_Record3.Type = "Email Harvester"
            _Crawler_Blacklist_Record3.Notes = "Unknown intent, but suspected to be a email harvester"

            Dim _Crawler_Blacklist_Record12 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record12.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
            _Crawler_Blacklist_Record12.Source_IPAddress = "58.61.164.141"
            _Crawler_Blacklist_Record12.Country = "CN"
            _Crawler_Blacklist_Record12.Type = "Unknown"
            _Crawler_Blacklist_Record12.Notes = "Unknown intentions"

            Dim _Crawler_Blacklist_Record13 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            ' The same agent string appears in more than one entry with different addresses.
            ' Matching on AgentName alone would therefore hit several entries.
            _Crawler_Blacklist_Record13.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
            _Crawler_Blacklist_Record13.Source_IPAddress = "219.153.53.155"
            _Crawler_Blacklist_Record13.Country = "CN"
            _Crawler_Blacklist_Record13.Type = "Vulnerability Checker, Email Harvester"
            _Crawler_Blacklist_Record13.Notes = "Suspect source is Chinese Army IT Unit"

            Dim _Crawler_Blacklist_Record14 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record14.AgentName = "core-project/1.0"
            _Crawler_Blacklist_Record14.Source_IPAddress = "210.205.6.228"
            _Crawler_Blacklist_Record14.Country = "KR"
            _Crawler_Blacklist_Record14.Type = "Vulnerability Checker, Email Harvester"
            _Crawler_Blacklist_Record14.Notes = "Suspect source is North Korean Army IT Unit"

            Dim _Crawler_Blacklist_Record15 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record15.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows 98)"
            _Crawler_Blacklist_Record15.Source_IPAddress = "208.68.174.123"
            _Crawler_Blacklist_Record15.Country = "US"
            _Crawler_Blacklist_Record15.Type = "Email Harvester"
            _Crawler_Blacklist_Record15.Notes = "Comes from New York City"

            Dim _Crawler_Blacklist_Record16 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record16.AgentName = "Morfeus Fucking Scanner"
            ' Reuses the address of the previous entry but gives a different country and category.
            ' Nothing in this method checks entries against each other for consistency.
            _Crawler_Blacklist_Record16.Source_IPAddress = "208.68.174.123"
            _Crawler_Blacklist_Record16.Country = "FR"
            _Crawler_Blacklist_Record16.Type = "Vulnerability Checker"
            _Crawler_Blacklist_Record16.Notes = "Comes from Paris France, Checking PHP web sites for hacking"

            Dim _Crawler_Blacklist_Record17 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record17.AgentName = "Mozilla/4.0+(compatible;+MSIE+4.01;+Windows+95)"
            _Crawler_Blacklist_Record17.Source_IPAddress = "81.88.124.30"
            _Crawler_Blacklist_Record17.Country = "RU"
            _Crawler_Blacklist_Record17.Type = "Vulnerability Checker"
            _Crawler_Blacklist_Record17.Notes = "Comes from Moscow Russia, Checking ASP web sites for hacking"

            Dim _Crawler_Blacklist_Record18 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record18.AgentName = "Mozilla/3.0+(compatible; Indy Library)"
            _Crawler_Blacklist_Record18.Source_IPAddress = "61.191.53.55"
            _Crawler_Blacklist_Record18.Country = "CN"
            _Crawler_Blacklist_Record18.Type = "Vulnerability Checker"
            _Crawler_Blacklist_Record18.Notes = "Comes from Hefai China, Checking web sites for hacking"

            Dim _Crawler_Blacklist_Record4 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record4.AgentName = "Toata dragostea mea pentru diavola"
            _Crawler_Blacklist_Record4.Source_IPAddress = "67.223.224.71"
            _Crawler_Blacklist_Record4.Country = "FR"
            _Crawler_Blacklist_Record4.Type = "Email Harvester, Statisitc Harvester, Log Harvester"
            _Crawler_Blacklist_Record4.Notes = "Worldwide, FR,KR,CN,IN,US Email Different source locations look for different items"

            Dim _Crawler_Blacklist_Record5 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record5.AgentName = "DataCha0s/2.0"
            _Crawler_Blacklist_Record5.Source_IPAddress = "66.90.103.116"
            _Crawler_Blacklist_Record5.Country = "US"
            _Crawler_Blacklist_Record5.Type = "Email Harvester"
            _Crawler_Blacklist_Record5.Notes = "Suspect it pirates a server and takes over, spreading itself."

            Dim _Crawler_Blacklist_Record6 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record6.AgentName = "Wget/1.10.2 (Red Hat modified)"
            _Crawler_Blacklist_Record6.Source_IPAddress = "61.146.233.114"
            _Crawler_Blacklist_Record6.Country = "CN"
            _Crawler_Blacklist_Record6.Type = "Virtual Web Server Exploitation"
            _Crawler_Blacklist_Record6.Notes = "Huazhou, China - Someone using CentOS Linux and WGet in China"

            Dim _Crawler_Blacklist_Record7 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record7.AgentName = "webcollage/1.135a"
            _Crawler_Blacklist_Record7.Source_IPAddress = "92.240.68.153"
            _Crawler_Blacklist_Record7.Country = "LV"
            _Crawler_Blacklist_Record7.Type = "Unknown"
            _Crawler_Blacklist_Record7.Notes = "Riga Latvia - Someone spoofing Webcollage.com"

            Dim _Crawler_Blacklist_Record8 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record8.AgentName = "Microsoft URL Control - 6.01.9782"
            _Crawler_Blacklist_Record8.Source_IPAddress = "66.246.252.122"
            _Crawler_Blacklist_Record8.Country = "US"
            _Crawler_Blacklist_Record8.Type = "Email Spammer"
            _Crawler_Blacklist_Record8.Notes = "Someone looking for email form to spread spam"

            Dim _Crawler_Blacklist_Record9 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record9.AgentName = "POE-Component-Client-HTTP/0.65 (perl; N; POE; en; rv:0.650000)"
            _Crawler_Blacklist_Record9.Source_IPAddress = "58.61.164.141"
            _Crawler_Blacklist_Record9.Country = "US"
            _Crawler_Blacklist_Record9.Type = "Word Research"
            _Crawler_Blacklist_Record9.Notes = "Some type of word research crawler"

            Dim _Crawler_Blacklist_Record10 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record10.AgentName = "Mozilla/5.0 (compatible; DBLBot/1.0; http://www.dontbuylists.com/)"
            _Crawler_Blacklist_Record10.Source_IPAddress = "195.128.18.18"
            _Crawler_Blacklist_Record10.Country = "UA"
            _Crawler_Blacklist_Record10.Type = "Unknown"
            _Crawler_Blacklist_Record10.Notes = "Comes out of Russia or Kiev Ukraine. Intentions are unknown"

            Dim _Crawler_Blacklist_Record11 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record11.AgentName = "Gaisbot/3.0 (robot06@gais.cs.ccu.edu.tw; http://gais.cs.ccu.edu.tw/robot.php)"
            _Crawler_Blacklist_Record11.Source_IPAddress = "122.147.76.69"
            _Crawler_Blacklist_Record11.Country = "TW"
            _Crawler_Blacklist_Record11.Type = "Educational"
            _Crawler_Blacklist_Record11.Notes = "Global Area Information Servers - Search enginge crawler of the National Chung Cheng University Taiwan"

            Dim _Crawler_Blacklist_Record19 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record19.AgentName = "Mozilla/5.0 (Windows; U; Windows NT 5.1; fr; rv:1.8.1) VoilaBot BETA 1.2 (support.voilabot@orange-ftgroup.com)"
            _Crawler_Blacklist_Record19.Source_IPAddress = "193.252.149.14"
            _Crawler_Blacklist_Record19.Country = "FR"
            _Crawler_Blacklist_Record19.Type = "Spambot"
            _Crawler_Blacklist_Record19.Notes = "Comes from Moulineaux France, Voila is the provider for Wanadoo"

            Dim _Crawler_Blacklist_Record20 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record20.AgentName = "WordPress/2.7"
            _Crawler_Blacklist_Record20.Source_IPAddress = "174.132.166.162"
            _Crawler_Blacklist_Record20.Country = "US"
            _Crawler_Blacklist_Record20.Type = "Spambot"
            _Crawler_Blacklist_Record20.Notes = "Comes from Houston Texas, No idea what this bots intentions are"

            Dim _Crawler_Blacklist_Record22 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record22.AgentName = "NV32ts"
            _Crawler_Blacklist_Record22.Source_IPAddress = "200.175.50.37"
            _Crawler_Blacklist_Record22.Country = "BR"
            _Crawler_Blacklist_Record22.Type = "SQL Injector"
            _Crawler_Blacklist_Record22.Notes = "Comes from Curitiba Brazil, This bots tries to inject SQL Statements"

            Dim _Crawler_Blacklist_Record23 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record23.AgentName = "panscient.com"
            _Crawler_Blacklist_Record23.Source_IPAddress = "38.100.8.50"
            _Crawler_Blacklist_Record23.Country = "US"
            _Crawler_Blacklist_Record23.Type = "Vertical Search Engines"
            _Crawler_Blacklist_Record23.Notes = "Comes from Washington DC, but is an Australian company."

            Dim _Crawler_Blacklist_Record24 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record24.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1)"
            _Crawler_Blacklist_Record24.Source_IPAddress = "208.64.29.146"
            _Crawler_Blacklist_Record24.Country = "US"
            _Crawler_Blacklist_Record24.Type = "Vertical Search Engines"
            _Crawler_Blacklist_Record24.Notes = "Comes from Las Vegas Nevada, Just crawling a little too much for my liking"

            Dim _Crawler_Blacklist_Record25 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record25.AgentName = "Get query results"
            _Crawler_Blacklist_Record25.Source_IPAddress = "75.17.54.30"
            _Crawler_Blacklist_Record25.Country = "US"
            _Crawler_Blacklist_Record25.Type = "SQL Injector"
            _Crawler_Blacklist_Record25.Notes = "Comes from San Jose CA, Trying to inject SQL Commands to database"

            Dim _Crawler_Blacklist_Record26 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record26.AgentName = "Lynx/2.8.5rel.1 libwww-FM/2.14 SSL-MM/1.4.1 OpenSSL/0.9.8b"
            _Crawler_Blacklist_Record26.Source_IPAddress = "64.182.124.212"
            _Crawler_Blacklist_Record26.Country = "US"
            _Crawler_Blacklist_Record26.Type = "Unknown"
            _Crawler_Blacklist_Record26.Notes = "Comes from Knoxville TN, looked at 1 page, that's it"

            Dim _Crawler_Blacklist_Record27 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record27.AgentName = "Mozilla/4.0"
            _Crawler_Blacklist_Record27.Source_IPAddress = "64.182.124.212"
            _Crawler_Blacklist_Record27.Country = "US"
            _Crawler_Blacklist_Record27.Type = "Unknown"
            _Crawler_Blacklist_Record27.Notes = "Comes from Knoxville TN, looked at 1 page, that's it"

            Dim _Crawler_Blacklist_Record28 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            _Crawler_Blacklist_Record28.AgentName = "libwww-perl/5.805"
            _Crawler_Blacklist_Record28.Source_IPAddress = "200.175.50.37"
            _Crawler_Blacklist_Record28.Country = "US"
            _Crawler_Blacklist_Record28.Type = "Educational"
            _Crawler_Blacklist_Record28.Notes = "Comes from Council Bluffs IA, Homemade perl crawler"

            Dim _Blacklist_Record29 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            ' Repeats the agent string and address of an earlier entry with a different Type and
            ' note, so the written file holds two entries for that pair.
            _Blacklist_Record29.AgentName = "Microsoft URL Control - 6.01.9782"
            _Blacklist_Record29.Source_IPAddress = "66.246.252.122"
            _Blacklist_Record29.Country = "US"
            _Blacklist_Record29.Type = "Unknown"
            _Blacklist_Record29.Notes = "Comes from NY NY, I suspect it to be a email harvester"

            Dim _Blacklist_Record30 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            ' Differs from an earlier entry's agent string by a single character, so an exact
            ' string comparison treats the two as separate agents.
            _Blacklist_Record30.AgentName = "Mozilla/5.0 (compatible; DBLBot/1.0; +http://www.dontbuylists.com/)"
            _Blacklist_Record30.Source_IPAddress = "195.128.18.18"
            _Blacklist_Record30.Country = "UA"
            _Blacklist_Record30.Type = "Email Harvester"
            _Blacklist_Record30.Notes = "Comes from Misto Ukraine, Don't buy list sounds fishy, claims to be an american company"

            '  Insert the record data into the Array List:...
            Dim _ArrayList(27) As CrawlerBlacklistDataCrawlerBlacklistRecord
            ' The array order follows this assignment list, not the numeric suffixes of the
            ' variable names. An upper bound of 27 gives 28 slots, indices 0 to 27, all filled
            ' below.
            _ArrayList(0) = _Crawler_Blacklist_Record1
            _ArrayList(1) = _Crawler_Blacklist_Record2
            _ArrayList(2) = _Crawler_Blacklist_Record3
            _ArrayList(3) = _Crawler_Blacklist_Record13
            _ArrayList(4) = _Crawler_Blacklist_Record14
            _ArrayList(5) = _Crawler_Blacklist_Record15
            _ArrayList(6) = _Crawler_Blacklist_Record16
            _ArrayList(7) = _Crawler_Blacklist_Record17
            _ArrayList(8) = _Crawler_Blacklist_Record18
            _ArrayList(9) = _Crawler_Blacklist_Record4
            _ArrayList(10) = _Crawler_Blacklist_Record5
            _ArrayList(11) = _Crawler_Blacklist_Record6
            _ArrayList(12) = _Crawler_Blacklist_Record7
            _ArrayList(13) = _Crawler_Blacklist_Record8
            _ArrayList(14) = _Crawler_Blacklist_Record9
            _ArrayList(15) = _Crawler_Blacklist_Record10
            _ArrayList(16) = _Crawler_Blacklist_Record11
            _ArrayList(17) = _Crawler_Blacklist_Record19
            _ArrayList(18) = _Crawler_Blacklist_Record20
            _ArrayList(19) = _Crawler_Blacklist_Record22
            _ArrayList(20) = _Crawler_Blacklist_Record23
            _ArrayList(21) = _Crawler_Blacklist_Record24
            _ArrayList(22) = _Crawler_Blacklist_Record25
            _ArrayList(23) = _Crawler_Blacklist_Record26
            _ArrayList(24) = _Crawler_Blacklist_Record27
            _ArrayList(25) = _Crawler_Blacklist_Record28
            _ArrayList(26) = _Blacklist_Record29
            _ArrayList(27) = _Blacklist_Record30

            ' The filled array becomes the repeated record element of the document. Its order is
            ' the order the entries appear in the file.
            _Crawler_Blacklist_Collection.CrawlerBlacklistRecord = _ArrayList

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = Nothing
            ' Serializer for the blacklist root type, written in one pass and then closed.
            serializer = New XmlSerializer(GetType(CrawlerBlacklistData))
            objStreamWriter = New StreamWriter(sXMLFile)
            serializer.Serialize(objStreamWriter, _Crawler_Blacklist_Collection)
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
        Catch ex As Exception
            ' Failure path: the writer is released first, then the exception is logged.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Writes CrawlerCount.xml with 17 named counters, one per search source plus a general
    ''' other.com bucket. Get_CrawlerCount later adds up every Count field in this file.
    ''' </summary>
    Private Sub Make_CrawlerCount_XMLFile()
        '  DESCRIPTION:
        '      Will construct the XMLdocument document for the CrawlerCount record.
        '
        Dim objStreamWriter As StreamWriter = Nothing
        Try
            Dim sXMLFile As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")

            '  Construct the Templates XML document, and save it...
            Dim _SearchCrawler_Collection As New SearchCrawlerData
            _SearchCrawler_Collection.Version = "2.0.0"

            ' Each counter has just a Name and a Count. The names look like domain keys, and
            ' whatever code updates the counts has to use exactly these strings to find an entry.
            Dim _alexa As New SearchCrawlerDataSearchCrawler
            _alexa.Name = "alexa.com"
            _alexa.Count = 0

            Dim _ask As New SearchCrawlerDataSearchCrawler
            _ask.Name = "ask.com"
            _ask.Count = 0

            Dim _aol As New SearchCrawlerDataSearchCrawler
            _aol.Name = "aol.com"
            _aol.Count = 0

            Dim _baidu As New SearchCrawlerDataSearchCrawler
            _baidu.Name = "baidu.com"
            _baidu.Count = 0

            Dim _bing As New SearchCrawlerDataSearchCrawler
            _bing.Name = "bing.com"
            _bing.Count = 0

            Dim _cuil As New SearchCrawlerDataSearchCrawler
            _cuil.Name = "cuil.com"
            _cuil.Count = 0

            Dim _excite As New SearchCrawlerDataSearchCrawler
            _excite.Name = "excite.com"
            _excite.Count = 0

            ' The only counter seeded above zero, so Get_CrawlerCount returns 1 on a freshly
            ' seeded file: sixteen zeros plus this one.
            Dim _google As New SearchCrawlerDataSearchCrawler
            _google.Name = "google.com"
            _google.Count = 1

            ' A catch-all entry whose name is built the same way as the others, so it sits in the
            ' list like any named source.
            Dim _other As New SearchCrawlerDataSearchCrawler
            _other.Name = "other.com"
            _other.Count = 0

            Dim _sogou As New SearchCrawlerDataSearchCrawler
            _sogou.Name = "sogou.com"
            _sogou.Count = 0

            Dim _superpages As New SearchCrawlerDataSearchCrawler
            _superpages.Name = "superpages.com"
            _superpages.Count = 0

            Dim _voilafr As New SearchCrawlerDataSearchCrawler
            _voilafr.Name = "voila.fr"
            _voilafr.Count = 0

            Dim _yahoo As New SearchCrawlerDataSearchCrawler
            _yahoo.Name = "yahoo.com"
            _yahoo.Count = 0

            Dim _yandex As New SearchCrawlerDataSearchCrawler
            _yandex.Name = "yandex.com"
            _yandex.Count = 0

            Dim _yellowpages As New SearchCrawlerDataSearchCrawler
            _yellowpages.Name = "yellowpages.com"
            _yellowpages.Count = 0

            Dim _exalead As New SearchCrawlerDataSearchCrawler
            _exalead.Name = "exalead.com"
            _exalead.Count = 0

            Dim _shopwiki As New SearchCrawlerDataSearchCrawler
            _shopwiki.Name = "shopwiki.com"
            _shopwiki.Count = 0

            '  Insert the record data into the Array List:...
            Dim _ArrayList(16) As SearchCrawlerDataSearchCrawler
            ' An upper bound of 16 gives 17 slots, matching the 17 counters above.
            _ArrayList(0) = _alexa
            _ArrayList(1) = _ask
            _ArrayList(2) = _aol
            _ArrayList(3) = _baidu
            _ArrayList(4) = _bing
            _ArrayList(5) = _cuil
            _ArrayList(6) = _excite
            _ArrayList(7) = _google
            _ArrayList(8) = _other
            _ArrayList(9) = _sogou
            _ArrayList(10) = _superpages
            _ArrayList(11) = _voilafr
            _ArrayList(12) = _yahoo
            _ArrayList(13) = _yandex
            _ArrayList(14) = _yellowpages
            _ArrayList(15) = _exalead
            _ArrayList(16) = _shopwiki
            ' The array index sets the element order in the written file. Readers go through the
            ' whole array, so the order has no effect on the total.
            _SearchCrawler_Collection.SearchCrawler = _ArrayList

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = Nothing
            serializer = New XmlSerializer(GetType(SearchCrawlerData))
            objStreamWriter = New StreamWriter(sXMLFile)
            ' Written in a single Serialize call. The file is complete only once the writer is
            ' closed just below.
            serializer.Serialize(objStreamWriter, _SearchCrawler_Collection)
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
        Catch ex As Exception
            ' On failure the writer is released before the error is logged.
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Dispose()
            End If
            If objStreamWriter IsNot Nothing Then
                objStreamWriter = Nothing
            End If
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Sub

    ' Get Sitemap.xml file creation date...
    Public Function Get_Sitemap_CreationDate() As Date
        '  Gets the XML sitemap.xml file creation date...
        '
        Try
            ' Starts as the default Date. If MapPath throws, the Catch logs and the function
            ' returns that default.
            Dim result As Date = Nothing
            Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/sitemap.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            ' For a missing file CreationTime does not throw. It returns a fixed placeholder time,
            ' so callers cannot tell from this value that sitemap.xml is absent.
            result = objFileInfo.CreationTime
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            ' Logged and swallowed. The function then returns the default Date because there is no
            ' Return after the Catch.
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Same shape as Get_Sitemap_CreationDate, but returns the last write time. A missing file also
    ''' yields a placeholder time here rather than an error.
    ''' </summary>
    Public Function Get_Sitemap_UpdateDate() As Date
        '  Gets the XML sitemap.xml file update date...
        '
        Try
            Dim result As Date = Nothing
            Dim strFilename As String = Nothing
            strFilename = System.Web.HttpContext.Current.Server.MapPath("~/sitemap.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            ' LastWriteTime changes whenever the file's content is rewritten, while CreationTime
            ' can stay the same across rewrites.
            result = objFileInfo.LastWriteTime
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Returns the sitemap size in whole kilobytes, where a kilobyte is 1024 bytes. A missing file
    ''' makes Length throw FileNotFoundException, which is logged, and the function returns 0.
    ''' </summary>
    Public Function Get_Sitemap_FileSize() As Long
        '  Gets the XML sitemap.xml file size...
        '
        Try
            Dim result As Long = 0
            Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/sitemap.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            ' The division produces a floating-point value, and assigning it to a Long rounds to
            ' the nearest whole number, halves going to the even neighbour. For example, 1,536
            ' bytes gives 1.5 and returns 2, 2,560 bytes gives 2.5 and returns 2, and 512 bytes or
            ' fewer return 0.
            result = objFileInfo.Length / 1024
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ' Get Robots.txt file creation date:
    Public Function Get_Robots_CreationDate() As Date
        '  Gets the Robots.txt file creation date...
        '
        Try
            ' Creation time of robots.txt in the site root. As with the sitemap, a missing file
            ' gives a placeholder time instead of an exception.
            Dim result As Date = Nothing
            Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/robots.txt")
            Dim objFileInfo As New FileInfo(strFilename)
            result = objFileInfo.CreationTime
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Last write time of robots.txt. Errors from MapPath are logged and the default Date is
    ''' returned.
    ''' </summary>
    Public Function Get_Robots_UpdateDate() As Date
        '  Gets the Robots.txt file update date...
        '
        Try
            Dim result As Date = Nothing
            Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/robots.txt")
            Dim objFileInfo As New FileInfo(strFilename)
            result = objFileInfo.LastWriteTime
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Size of robots.txt in whole kilobytes, rounded as in Get_Sitemap_FileSize. A small
    ''' robots.txt of 512 bytes or fewer reports 0, the same value returned when the file is
    ''' missing.
    ''' </summary>
    Public Function Get_Robots_FileSize() As Long
        '  Gets the Robots.txt file size...
        '
        Try
            ' Nothing for a Long is already 0, so the explicit assignment below leaves the
            ' starting value unchanged.
            Dim result As Long = Nothing
            Dim strFilename As String = Nothing
            result = 0
            strFilename = System.Web.HttpContext.Current.Server.MapPath("~/robots.txt")
            Dim objFileInfo As New FileInfo(strFilename)
            ' Floating-point division, then rounding to even on assignment to the Long: 3,584
            ' bytes gives 3.5 and returns 4.
            result = objFileInfo.Length / 1024
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Size in whole kilobytes of the journal file that Make_SearchBotJournel_XMLFile seeds. The
    ''' path keeps the Journel spelling even though this member's name uses Journal.
    ''' </summary>
    Public Function Get_SearchBotJournal_FileSize() As Long
        '  Gets the SearchBotJournal file size...
        '
        Try
            Dim result As Long = Nothing
            Dim strFilename As String = Nothing
            result = 0
            strFilename = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            ' A seeded journal with one record is well under 1024 bytes, so this usually returns 0
            ' or 1 until more visits are added.
            result = objFileInfo.Length / 1024
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Size in whole kilobytes of SearchBotRecord.xml. The seeded file with 34 records is much
    ''' larger than the other seeds, so it is the first to report a non-zero size.
    ''' </summary>
    Public Function Get_SearchBotRecord_FileSize() As Long
        '  Gets the SearchBotRecord file size...
        '
        Try
            Dim result As Long = Nothing
            Dim strFilename As String
            result = 0
            strFilename = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            result = objFileInfo.Length / 1024
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Size in whole kilobytes of CrawlerCount.xml. Missing-file errors are logged and give 0.
    ''' </summary>
    Public Function Get_CrawlerCount_FileSize() As Long
        '  Gets the CrawlerCount file size...
        '
        Try
            Dim result As Long = Nothing
            Dim strFilename As String
            result = 0
            strFilename = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            result = objFileInfo.Length / 1024
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Despite the CrawlerRecord name, this reads the creation time of SearchBotRecord.xml. On a
    ''' fresh setup that time is when CheckForFilesAndFolders wrote the seed.
    ''' </summary>
    Public Function Get_CrawlerRecord_CreationDate() As Date
        '  Gets the CrawlerRecord file creation date...
        '
        Try
            Dim result As Date = Nothing
            Dim strFilename As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
            Dim objFileInfo As New FileInfo(strFilename)
            result = objFileInfo.CreationTime
            objFileInfo = Nothing
            Return result
        Catch ex As Exception
            Call Record_CrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
        End Try
    End Function


    ''' <summary>
    ''' Returns robots.txt prepared for display inside an HTML page. On any error in opening or
    ''' reading, the exception message is returned as the result instead of the file text.
    ''' </summary>
    Public Function Read_RobotsTxt() As String
        Dim result As String = Nothing
        Dim sFile As String = System.Web.HttpContext.Current.Server.MapPath("~/robots.txt")
        Dim sr As StreamReader = Nothing
        Try
            ' File.OpenText reads the file as UTF-8 text and fails if it is missing. That failure
            ' goes to the Catch below.
            sr = File.OpenText(sFile)
            ' Worked example: the text "Disallow: /a&b", then CR LF, then "Allow: /" comes out of
            ' the next line as "Disallow: /a&amp;b<br>Allow: /".
            result = sr.ReadToEnd()
            ' The text is HTML-encoded, then only exact CR LF pairs become <br>. A file with bare LF
            ' line ends keeps them, so it shows as one line in HTML.
            result = HttpUtility.HtmlEncode(result).Replace(vbCrLf, "<br>")
        Catch ex As Exception
            ' Returning here skips the reader cleanup below. This is the only branch that returns
            ' something other than file content.
            Return ex.Message
        End Try
        ' Reached only after a successful read, because the Catch returns directly. Close releases
        ' the file, and the later steps act on the same reader again.
        If sr IsNot Nothing Then
            sr.Close()
        End If
        If sr IsNot Nothing Then
            sr.Dispose()
        End If
        If sr IsNot Nothing Then
            sr = Nothing
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns sitemap.xml prepared for display as text in an HTML page. Its tags are encoded so
    ''' that a browser shows them instead of parsing them.
    ''' </summary>
    Public Function Read_SitemapXml() As String
        Dim result As String = Nothing
        Dim sFile As String = System.Web.HttpContext.Current.Server.MapPath("~/sitemap.xml")
        Dim sr As StreamReader = Nothing
        Try
            sr = File.OpenText(sFile)
            ' After the next line an element such as <loc> becomes &lt;loc&gt;, so the whole
            ' document shows as literal markup.
            result = sr.ReadToEnd()
            ' The markup is HTML-encoded so that it shows as text, then only exact CR LF pairs
            ' become <br>. Bare LF line ends are left as they are.
            result = HttpUtility.HtmlEncode(result).Replace(vbCrLf, "<br>")
        Catch ex As Exception
            ' The exception message takes the place of the content. Callers that show the result
            ' will display the error text where the sitemap would be.
            Return ex.Message
        End Try
        ' Only the success path reaches this cleanup. The file handle is released here.
        If sr IsNot Nothing Then
            sr.Close()
        End If
        If sr IsNot Nothing Then
            sr.Dispose()
        End If
        If sr IsNot Nothing Then
            sr = Nothing
        End If
        Return result
    End Function


    ''' <summary>
    ''' Deserializes CrawlerCount.xml and returns the sum of every counter's Count. Any failure,
    ''' such as a missing file, bad XML or an empty counter list, is caught without logging, and
    ''' whatever total was reached is returned, which is 0 when the failure happens before the loop.
    ''' </summary>
    Public Function Get_CrawlerCount() As Integer
        '  DESCRIPTION:
        '      Read the CrawlerCount.xml file data and returns total search engine counts...
        '
        Dim result As Integer = 0
        Dim objStreamReader As StreamReader = Nothing
        Try
            Dim _index As Integer
            Dim _Count As Integer

            Dim sCrawlerCountFilePath As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(SearchCrawlerData))
            ' Handlers are attached before Deserialize runs so that unknown elements and
            ' attributes in the file go to them. Both handlers take no action, so such content
            ' does not stop the read.
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            ' Opens the file for reading. A missing file throws FileNotFoundException here, and
            ' the Catch turns that into a result of 0.
            objStreamReader = New StreamReader(sCrawlerCountFilePath)
            Dim _CrawlCountData As New SearchCrawlerData
            ' The cast assumes the root element matches SearchCrawlerData. A different root makes
            ' Deserialize throw InvalidOperationException, which also ends in 0.
            _CrawlCountData = CType(serializer.Deserialize(objStreamReader), SearchCrawlerData)
            ' The reader is closed as soon as the data is in memory, so the file is not held open
            ' while the counts are added up.
            If objStreamReader IsNot Nothing Then
                objStreamReader.Close()
            End If
            Dim _crawlerList() As SearchCrawlerDataSearchCrawler = Nothing
            _crawlerList = _CrawlCountData.SearchCrawler

            ' If the file has no counter entries and SearchCrawler comes back as Nothing, reading
            ' Length throws and the function returns 0.
            Dim _TotalCount As Integer = _crawlerList.Length
            _Count = 0

            For _index = 0 To _TotalCount - 1
                '  Get total for each crawler specified and add it to the[result] total...
                _Count = _crawlerList(_index).Count
                result = result + _Count
            Next
            ' Dispose after Close on the success path, repeating the release of the same reader.
            If objStreamReader IsNot Nothing Then
                objStreamReader.Dispose()
            End If
            If objStreamReader IsNot Nothing Then
                objStreamReader = Nothing
            End If
        Catch ex As Exception
            ' The failure path releases the reader if it was opened. The error is not logged,
            ' unlike in the file-metadata members.
            If objStreamReader IsNot Nothing Then
                objStreamReader.Dispose()
            End If
            If objStreamReader IsNot Nothing Then
                objStreamReader = Nothing
            End If
        End Try
        ' Either the full sum or the partial value reached before the failure.
        Return result
    End Function

    ''' <summary>
    ''' Deserializes the journal and returns how many distinct Landing_Page values it holds, not how
    ''' many visit records. Errors are caught without logging and give 0.
    ''' </summary>
    Public Function Get_CrawlerPageVisits() As Integer
        '  DESCRIPTION:
        '      Read the SearchBotJournel.xml file data and returns total web page visits by web crawlers...
        '
        Dim result As Integer = 0
        Dim objStreamReader As StreamReader = Nothing
        Try
            Dim sCrawlerJournelFilePath As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")

            '  Make Serializer, deserializer, then write the data out to the XMLdocument document...
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(SearchBot_Journel))
            ' Same no-op handlers as in Get_CrawlerCount, so extra elements or attributes in the
            ' journal are passed over.
            AddHandler serializer.UnknownNode, New XmlNodeEventHandler(AddressOf Me.serializer_UnknownNode)
            AddHandler serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Me.serializer_UnknownAttribute)
            objStreamReader = New StreamReader(sCrawlerJournelFilePath)
            Dim _CrawlerData As New SearchBot_Journel
            ' A root element that does not match SearchBot_Journel makes Deserialize throw, and
            ' the function then returns 0.
            _CrawlerData = CType(serializer.Deserialize(objStreamReader), SearchBot_Journel)
            If objStreamReader IsNot Nothing Then
                ' Closed right after deserializing, so the counting loop below works only on data
                ' already in memory.
                objStreamReader.Close()
            End If
            Dim _crawlerList() As SearchBot_JournelSearchBot_Record = Nothing
            _crawlerList = _CrawlerData.SearchBot_Record

            ' A journal without any SearchBot_Record entries that leaves the array as Nothing
            ' throws here and results in 0.
            Dim _TotalCount As Integer = _crawlerList.Length
            Dim _index As Integer
            Dim _landingPage As String = Nothing
            ' Holds each landing page the first time it is seen. Its final Count is the result.
            Dim _PageVisits As New List(Of String)
            For _index = 0 To _TotalCount - 1
                '  Get total for each crawler specified and add it to the[result] total...
                _landingPage = _crawlerList(_index).Landing_Page
                ' List.Contains compares strings exactly and with case, so "/About" and "/about"
                ' count as two pages. A Nothing landing page also counts once as its own distinct
                ' value.
                If _PageVisits.Contains(_landingPage) = False Then
                    _PageVisits.Add(_crawlerList(_index).Landing_Page)
                Else
                    '  Don't add it to the list as this landing page is already counted as a page visit...
                End If
            Next
            ' Worked example: records with pages "/", "/news" and "/" give a result of 2. A
            ' freshly seeded journal gives 1.
            result = _PageVisits.Count()
            If objStreamReader IsNot Nothing Then
                objStreamReader.Dispose()
            End If
            If objStreamReader IsNot Nothing Then
                objStreamReader = Nothing
            End If
        Catch ex As Exception
            ' Failure path: the reader is released without logging, and the result stays at 0
            ' unless the loop had already finished.
            If objStreamReader IsNot Nothing Then
                objStreamReader.Close()
            End If
            If objStreamReader IsNot Nothing Then
                objStreamReader.Dispose()
            End If
            If objStreamReader IsNot Nothing Then
                objStreamReader = Nothing
            End If
        End Try
        Return result
    End Function

    '  The handler is called when an unknown node is seen in the xml...
    '
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        ' Handler for XmlSerializer.UnknownNode in both readers. It only copies the current
        ' HttpContext into a local and returns, so unknown nodes are neither recorded nor
        ' rejected, and deserialization continues past them.
        Dim xt As System.Web.HttpContext = System.Web.HttpContext.Current
    End Sub
    ''' <summary>
    ''' Handler for XmlSerializer.UnknownAttribute in both readers. It reads the attribute and the
    ''' context into locals and does nothing further, so deserialization continues.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute
        Dim xt As System.Web.HttpContext = System.Web.HttpContext.Current
        ' The unrecognised attribute is available here but is not stored, so its value is left out
        ' of the deserialized object.
        attr = e.Attr
    End Sub

    '  Error Logging:
    Private Sub Record_CrawlerClass_Error(ByVal ErrorMessage As String, ByVal StackTrace As String)
        '  Record an error response status code that occurs in the application...
        '
        Try
            ' Appends one entry to a text log in the logs folder for each call. StreamWriter
            ' creates the file on first use but not its folder, so entries can only be written
            ' after DoesFoldersExist has made the folder. Nothing here trims the file.
            Dim sFile As String = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/CrawlerAnayiticsClass_Errors.txt")
            ' The formatted strings are converted back to Date values, so the text written below
            ' follows the server culture's default Date-to-text form, not the yyyy-MM-dd and
            ' HH:mm:ss patterns used to build them.
            Dim _errorDate As Date = Date.Now.ToString("yyyy-MM-dd")
            Dim _errorTime As Date = Date.Now.ToString("HH:mm:ss")
            ' The True argument opens the file for appending, so earlier entries are kept and each
            ' new one is added at the end.
            Dim sw As StreamWriter = New StreamWriter(sFile, True)
            ' Each entry is a timestamp line ending in the message, followed by a line with the
            ' stack trace in square brackets. For example, a message "Access denied" gives the
            ' date, " - ", the time, ": Access denied", then the bracketed trace.
            sw.WriteLine(_errorDate & " - " & _errorTime & ":" & " " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
            sw.Flush()
            ' Flush and Close run only when WriteLine succeeds. An exception before this point
            ' jumps to the empty Catch without closing the writer.
            sw.Close()
            sw = Nothing
        Catch ex As Exception
            '  The error log itself can't be written, so there is nowhere left to record this error...
        End Try
    End Sub

End Class
End Namespace
