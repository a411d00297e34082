' Detects search-engine crawlers and unwanted agents from the current ASP.NET request and keeps
' their history in XML files under App_Data/HKB. searchCrawler_Detection is the per-request entry
' point. It first calls check_For_FilesAndFolders, which seeds any missing folder or XML file
' through XmlSerializer, then reads the user agent, client address and page address from
' HttpContext.Current and tests an ordered chain of case-insensitive patterns. The first crawler
' pattern that matches records the visit through four helper objects and returns True. Java
' agents, blank agents and agents listed in the blacklist file are journalled and answered with a
' 500 status instead. Most failures go to a text log through record_CaptureCrawlerClass_Error
' rather than to the caller, and nearly every method reads HttpContext.Current, so calls must run
' on a request thread.
Imports System.Web
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Namespace HKB_Project.cyneVik
Public Class HKB_Capture_Crawler_Class

    Private MySearchBotRecord() As SearchBot_Record_DataSearchbot_Record

    ''' <summary>
    ''' Makes sure all seven XML data files exist. Each file is checked and created on its own, so
    ''' deleting one file rebuilds only that file, with its seed contents. Result is overwritten by
    ''' every check and each block leaves it True, so a normal return is always True; the value says
    ''' nothing about whether a make_ call managed to write its file. None of this is inside a Try,
    ''' so an exception from MapPath, for example when no request is current, reaches the caller
    ''' unlogged.
    ''' </summary>
    Public Function check_For_FilesAndFolders() As Boolean
        Dim Result As Boolean = True

        ' Folder creation depends on this one file: the folders are made only when
        ' CrawlerCount.xml is missing. If CrawlerCount.xml exists but a folder such as data or
        ' images has been removed, none of the later steps recreates that folder, because they
        ' only test their own files.
        Result = does_CrawlerCount_XML_Exist()
        If (Result = False) Then

            ' The XML files below are all written under "~/App_Data/HKB", which this call creates
            ' with the others.
            does_Folders_Exist()
            ' Must run after does_Folders_Exist, since a StreamWriter does not create a missing
            ' folder and would throw DirectoryNotFoundException, which the make_ method would only
            ' log. Each make_ method swallows its own failures, so setting Result True afterwards
            ' does not mean the file was written. A file that failed to be created is simply still
            ' missing, and it is tried again on the next call.
            make_CrawlerCount_XMLFile()
            Result = True
        End If

        ' Each remaining block follows the same test-then-create pattern, and they do not depend
        ' on one another. Their order only decides which file is written first on a fresh install,
        ' where every file is missing.
        Result = does_SearchBotJournel_XML_Exist()
        If (Result = False) Then
            make_SearchBotJournel_XMLFile()
            Result = True
        End If

        Result = does_SearchBotRecord_XML_Exist()
        If (Result = False) Then
            make_SearchBotRecord_XMLFile()
            Result = True
        End If

        Result = does_CrawlerAgent_XML_Exist()
        If (Result = False) Then
            make_CrawlerAgent_XMLFile()
            Result = True
        End If

        Result = does_CrawlerBlacklist_XML_Exist()
        If (Result = False) Then
            make_CrawlerBlackList_XMLFile()
            Result = True
        End If

        Result = does_RampartRecord_XML_Exist()
        If (Result = False) Then
            make_RampartRecord_XMLFile()
            Result = True
        End If

        Result = does_RampartJournal_XML_Exist()
        If (Result = False) Then
            make_RampartJournal_XMLFile()
            Result = True
        End If

        ' As traced through the blocks above, Result always holds True at this point.
        ' searchCrawler_Detection calls this method without reading the value.
        Return Result
    End Function

    ''' <summary>
    ''' This creates the four folders under "~/cyneVik", parent first, then "~/App_Data/HKB", where
    ''' the crawler files go. Directory.CreateDirectory
    ''' also creates any missing parents, so the order is not required for success. Result is never
    ''' set, so the value returned is False, and the only caller ignores it. Any failure, such as no
    ''' write permission, is logged and also returns False.
    ''' </summary>
    Private Function does_Folders_Exist() As Boolean
        Try
            Dim Result As Boolean = False

            Dim DataRoot As String = Nothing
            ' MapPath turns the app-relative "~/" path into a physical path under the application
            ' root. It needs HttpContext.Current, so outside a request this line throws
            ' NullReferenceException into the Catch below. The same MapPath pattern repeats for
            ' each folder, and each is checked with DirectoryInfo.Exists before it is created.
            DataRoot = HttpContext.Current.Server.MapPath("~/cyneVik")
            Dim myFolder As DirectoryInfo = New DirectoryInfo(DataRoot)
            If Not myFolder.Exists Then
                Dim dInfo As DirectoryInfo = Directory.CreateDirectory(DataRoot)
                dInfo = Nothing
            End If

            DataRoot = HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
            Dim myFolder2 As DirectoryInfo = New DirectoryInfo(DataRoot)
            If Not myFolder2.Exists Then
                Dim dInfo2 As DirectoryInfo = Directory.CreateDirectory(DataRoot)
                dInfo2 = Nothing
            End If

            DataRoot = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/data")
            Dim myFolder3 As DirectoryInfo = New DirectoryInfo(DataRoot)
            If Not myFolder3.Exists Then
                Dim dInfo3 As DirectoryInfo = Directory.CreateDirectory(DataRoot)
                dInfo3 = Nothing
            End If

            DataRoot = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
            Dim myFolder4 As DirectoryInfo = New DirectoryInfo(DataRoot)
            If Not myFolder4.Exists Then
                Dim dInfo4 As DirectoryInfo = Directory.CreateDirectory(DataRoot)
                dInfo4 = Nothing
            End If

            ' Every XML file in this class is written into this last folder. The error log used by
            ' record_CaptureCrawlerClass_Error goes to a logs folder under cyneVik/HKB, which is
            ' not among the folders created here, so that folder must exist for errors to be
            ' recorded.
            DataRoot = HttpContext.Current.Server.MapPath("~/App_Data/HKB")
            Dim myFolder5 As DirectoryInfo = New DirectoryInfo(DataRoot)
            If Not myFolder5.Exists Then
                Dim dInfo5 As DirectoryInfo = Directory.CreateDirectory(DataRoot)
                dInfo5 = Nothing
            End If

            myFolder = Nothing
            myFolder2 = Nothing
            myFolder3 = Nothing
            myFolder4 = Nothing
            myFolder5 = Nothing

            Return Result

        Catch ex As Exception
            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)

        End Try
    End Function

    ''' <summary>
    ''' FileInfo.Exists is False not only for a missing file but also when the path names a folder
    ''' or cannot be read because of permissions, and it does not throw in these cases. Any of them
    ''' makes check_For_FilesAndFolders try to write a fresh seed file. The file name keeps the
    ''' spelling "Journel", which has to match the name make_SearchBotJournel_XMLFile writes.
    ''' Otherwise every call would find the file missing and write the seed again.
    ''' </summary>
    Private Function does_SearchBotJournel_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Same existence test for SearchBotRecord.xml, the 34-record file seeded by
    ''' make_SearchBotRecord_XMLFile. Only existence is tested, never content, so a True here leaves
    ''' the file untouched even if it is empty or not valid XML.
    ''' </summary>
    Private Function does_SearchBotRecord_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' This test decides more than its own file. check_For_FilesAndFolders also creates the folder
    ''' tree only when this returns False, so the presence of CrawlerCount.xml is taken as proof
    ''' that all the folders exist.
    ''' </summary>
    Private Function does_CrawlerCount_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Tests the name CrawlerBlacklist.xml with a lower-case "l" in "list", while
    ''' check_Crawler_BlackList_Rampart opens CrawlerBlackList.xml. The two strings reach the same
    ''' file only on a case-insensitive file system, such as the usual Windows one, so a rename must
    ''' keep them in agreement.
    ''' </summary>
    Private Function does_CrawlerBlacklist_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Tests RampartRecord.xml, which make_RampartRecord_XMLFile seeds with a single counted entry.
    ''' As with the other files, only existence is tested.
    ''' </summary>
    Private Function does_RampartRecord_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Tests RampartJournal.xml. When it is missing, make_RampartJournal_XMLFile reseeds it with
    ''' one entry stamped with the current date and time.
    ''' </summary>
    Private Function does_RampartJournal_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' The method name says CrawlerAgent but the file tested is CrawlerAgentRecord.xml, the same
    ''' path make_CrawlerAgent_XMLFile writes. A rename must change both strings together, or the
    ''' file would be rewritten on every call.
    ''' </summary>
    Private Function does_CrawlerAgent_XML_Exist() As Boolean
        Dim Result As Boolean = False

        Dim Missing_FilePath As String = Nothing
        Missing_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerAgentRecord.xml")
        Dim Missing_FileInfo As FileInfo = New FileInfo(Missing_FilePath)
        If Missing_FileInfo.Exists Then
            'Found
            Result = True
        Else
            'Not Found
            Result = False
        End If

        Missing_FileInfo = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Writes CrawlerCount.xml from scratch: one counter per search engine, 17 in all, each a Name
    ''' and Count pair under a root that carries Version. StreamWriter(path) creates the file or
    ''' truncates an existing one, so calling this while the file exists would reset every count.
    ''' check_For_FilesAndFolders calls it only when the file is missing.
    ''' </summary>
    Private Sub make_CrawlerCount_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerCount.xml")

            Dim rootObject As New SearchCrawlerData
            ' Every seed file in this class gets the same "2.0.0" string as its root Version.
            rootObject.Version = "2.0.0"

            ' The upper bound 16 gives 17 slots, indices 0 to 16, and all of them are filled
            ' below. Adding an engine means raising the bound, or the extra assignment throws
            ' IndexOutOfRangeException.
            Dim MySearchBotArray(16) As SearchCrawlerDataSearchCrawler

            ' The numbers in these variable names are labels only. What fixes a counter's position
            ' in the file is the array slot it is assigned to further down, and what links it to
            ' the detection code is its Name string.
            Dim MySearchBot_Item1 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item1.Name = "alexa.com"
            MySearchBot_Item1.Count = 0

            Dim MySearchBot_Item2 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item2.Name = "ask.com"
            MySearchBot_Item2.Count = 0

            Dim MySearchBot_Item7 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item7.Name = "aol.com"
            MySearchBot_Item7.Count = 0

            Dim MySearchBot_Item8 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item8.Name = "baidu.com"
            MySearchBot_Item8.Count = 0

            Dim MySearchBot_Item9 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item9.Name = "bing.com"
            MySearchBot_Item9.Count = 0

            Dim MySearchBot_Item10 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item10.Name = "cuil.com"
            MySearchBot_Item10.Count = 0

            Dim MySearchBot_Item11 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item11.Name = "excite.com"
            MySearchBot_Item11.Count = 0

            Dim MySearchBot_Item12 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item12.Name = "google.com"
            ' This is the only counter that does not start at zero. It begins at 1, in step with
            ' the single GoogleBot visit that make_SearchBotJournel_XMLFile seeds into the
            ' journal.
            MySearchBot_Item12.Count = 1

            Dim MySearchBot_Item13 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item13.Name = "other.com"
            MySearchBot_Item13.Count = 0

            Dim MySearchBot_Item14 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item14.Name = "sogou.com"
            MySearchBot_Item14.Count = 0

            Dim MySearchBot_Item3 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item3.Name = "superpages.com"
            MySearchBot_Item3.Count = 0

            Dim MySearchBot_Item4 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item4.Name = "voila.fr"
            MySearchBot_Item4.Count = 0

            Dim MySearchBot_Item5 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item5.Name = "yahoo.com"
            MySearchBot_Item5.Count = 0

            Dim MySearchBot_Item6 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item6.Name = "yandex.com"
            MySearchBot_Item6.Count = 0

            Dim MySearchBot_Item15 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item15.Name = "yellowpages.com"
            MySearchBot_Item15.Count = 0
            Dim MySearchBot_Item16 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item16.Name = "exalead.com"
            MySearchBot_Item16.Count = 0
            Dim MySearchBot_Item17 As New SearchCrawlerDataSearchCrawler
            MySearchBot_Item17.Name = "shopwiki.com"
            MySearchBot_Item17.Count = 0

            ' The slot order, which is the order in the file, is alphabetical by Name. The Item
            ' numbers in the variable names do not follow it. The 17 Names here are the keys the
            ' detection branches pass to update_Crawler_Count.
            MySearchBotArray(0) = MySearchBot_Item1
            MySearchBotArray(1) = MySearchBot_Item2
            MySearchBotArray(2) = MySearchBot_Item7
            MySearchBotArray(3) = MySearchBot_Item8
            MySearchBotArray(4) = MySearchBot_Item9
            MySearchBotArray(5) = MySearchBot_Item10
            MySearchBotArray(6) = MySearchBot_Item11
            MySearchBotArray(7) = MySearchBot_Item12
            MySearchBotArray(8) = MySearchBot_Item13
            MySearchBotArray(9) = MySearchBot_Item14
            MySearchBotArray(10) = MySearchBot_Item3
            MySearchBotArray(11) = MySearchBot_Item4
            MySearchBotArray(12) = MySearchBot_Item5
            MySearchBotArray(13) = MySearchBot_Item6
            MySearchBotArray(14) = MySearchBot_Item15
            MySearchBotArray(15) = MySearchBot_Item16
            MySearchBotArray(16) = MySearchBot_Item17

            rootObject.SearchCrawler = MySearchBotArray

            Dim mySerializer As XmlSerializer = Nothing
            ' XmlSerializer(Type) builds a serializer for the type by reflection and reuses the
            ' generated code for later calls with the same type, so the first use in a process is
            ' the slow one. Only public read/write members of the data classes are written, and
            ' each class needs a public parameterless constructor, or this constructor throws
            ' InvalidOperationException into the Catch.
            mySerializer = New XmlSerializer(GetType(SearchCrawlerData))
            ' A StreamWriter given only a path writes UTF-8 without a byte order mark and replaces
            ' any existing file. XmlSerializer then writes an XML declaration naming utf-8,
            ' followed by the root element with Version and one child element per array slot, in
            ' index order.
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            ' Close flushes the serialized text and releases the file, so other code can open it
            ' later in the same request. Dispose and clearing the variable afterwards change
            ' nothing further.
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            ' Reached when anything above fails, including Serialize failing part way through.
            ' Closing here frees the file handle, but a partly written file stays on disk. Since
            ' later checks test existence only, such a file is not rebuilt automatically and has
            ' to be deleted by hand before it is seeded again.
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds CrawlerAgentRecord.xml with one entry holding an agent string and a source address.
    ''' Like the other seed writers it truncates any existing file, so it must run only when the
    ''' file is missing, which is how check_For_FilesAndFolders uses it.
    ''' </summary>
    Private Sub make_CrawlerAgent_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerAgentRecord.xml")

            Dim rootObject As New CrawlerAgentRecord
            rootObject.Version = "2.0.0"

            ' An upper bound of 0 gives exactly one slot. Adding a second seed entry means raising
            ' the bound to 1 before assigning index 1, or the assignment throws
            ' IndexOutOfRangeException and the Catch logs it without writing the file.
            Dim CrawlerAgent_Record(0) As CrawlerAgentRecordCrawlerAgentRecordData

            Dim CrawlerAgent_Record_Item10 As New CrawlerAgentRecordCrawlerAgentRecordData
            CrawlerAgent_Record_Item10.AgentName = "msnbot/1.1+(+http://search.msn.com/msnbot.htm)"
            CrawlerAgent_Record_Item10.Source_IPAddress = "65.55.211.138"

            CrawlerAgent_Record(0) = CrawlerAgent_Record_Item10

            rootObject.CrawlerAgentRecordData = CrawlerAgent_Record

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(CrawlerAgentRecord))
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds the blacklist that check_Crawler_BlackList_Rampart reads on requests. Each record
    ''' carries an agent string, a source address, a country code, a type label and free notes. Only
    ''' AgentName takes part in matching there. The other four fields of the matching record are
    ''' copied into the Rampart journal entry, so they describe the listed agent rather than the
    ''' request being checked.
    ''' </summary>
    Private Sub make_CrawlerBlackList_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlacklist.xml")

            Dim rootObject As New CrawlerBlacklistData
            rootObject.Version = "2.0.0"

            ' Bound 27 gives 28 slots, indices 0 to 27, and every one is filled below. A new
            ' record needs the bound raised and an assignment added. A record object that is built
            ' but never placed in a slot is not written to the file, so it cannot match anything.
            Dim Crawler_Blacklist(27) As CrawlerBlacklistDataCrawlerBlacklistRecord

            ' As with the counters, the item number is only a variable label. Matching order comes
            ' from the slot index each record receives in the assignment list further down.
            Dim Crawler_Blacklist_Item1 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item1.AgentName = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            Crawler_Blacklist_Item1.Source_IPAddress = "91.205.124.9"
            Crawler_Blacklist_Item1.Country = "RU"
            Crawler_Blacklist_Item1.Type = "Email Harvester"
            Crawler_Blacklist_Item1.Notes = "Unknown intent, but suspected to be a email harvester"

            Dim Crawler_Blacklist_Item2 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item2.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 1.1.4322) Babya Discoverer  8.0:"
            Crawler_Blacklist_Item2.Source_IPAddress = "91.205.124.9"
            Crawler_Blacklist_Item2.Country = "RU"
            Crawler_Blacklist_Item2.Type = "Email Harvester"
            Crawler_Blacklist_Item2.Notes = "Unknown intent, but suspected to be a email harvester"

            Dim Crawler_Blacklist_Item11 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item11.AgentName = ".NET Framework Test Client"
            Crawler_Blacklist_Item11.Source_IPAddress = "75.83.214.33"
            Crawler_Blacklist_Item11.Country = "US"
            Crawler_Blacklist_Item11.Type = "Email Harvester"
            Crawler_Blacklist_Item11.Notes = "Unknown intent, but suspected to be a email harvester"

            Dim Crawler_Blacklist_Item24 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item24.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
            Crawler_Blacklist_Item24.Source_IPAddress = "58.61.164.141"
            Crawler_Blacklist_Item24.Country = "CN"
            Crawler_Blacklist_Item24.Type = "Unknown"
            Crawler_Blacklist_Item24.Notes = "Unknown intentions"

            Dim Crawler_Blacklist_Item25 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item25.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
            Crawler_Blacklist_Item25.Source_IPAddress = "219.153.53.155"
            Crawler_Blacklist_Item25.Country = "CN"
            Crawler_Blacklist_Item25.Type = "Vulnerability Checker, Email Harvester"
            Crawler_Blacklist_Item25.Notes = "Suspect source is Chinese Army IT Unit"

            Dim Crawler_Blacklist_Item26 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item26.AgentName = "core-project/1.0"
            Crawler_Blacklist_Item26.Source_IPAddress = "210.205.6.228"
            Crawler_Blacklist_Item26.Country = "KR"
            Crawler_Blacklist_Item26.Type = "Vulnerability Checker, Email Harvester"
            Crawler_Blacklist_Item26.Notes = "Suspect source is North Korean Army IT Unit"

            Dim Crawler_Blacklist_Item27 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item27.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows 98)"
            Crawler_Blacklist_Item27.Source_IPAddress = "208.68.174.123"
            Crawler_Blacklist_Item27.Country = "US"
            Crawler_Blacklist_Item27.Type = "Email Harvester"
            Crawler_Blacklist_Item27.Notes = "Comes from New York City"

            Dim Crawler_Blacklist_Item28 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item28.AgentName = "Morfeus Fucking Scanner"
            Crawler_Blacklist_Item28.Source_IPAddress = "208.68.174.123"
            Crawler_Blacklist_Item28.Country = "FR"
            Crawler_Blacklist_Item28.Type = "Vulnerability Checker"
            Crawler_Blacklist_Item28.Notes = "Comes from Paris France, Checking PHP web sites for hacking"

            Dim Crawler_Blacklist_Item29 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item29.AgentName = "Mozilla/4.0+(compatible;+MSIE+4.01;+Windows+95)"
            Crawler_Blacklist_Item29.Source_IPAddress = "81.88.124.30"
            Crawler_Blacklist_Item29.Country = "RU"
            Crawler_Blacklist_Item29.Type = "Vulnerability Checker"
            Crawler_Blacklist_Item29.Notes = "Comes from Moscow Russia, Checking ASP web sites for hacking"

            Dim Crawler_Blacklist_Item30 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item30.AgentName = "Mozilla/3.0+(compatible; Indy Library)"
            Crawler_Blacklist_Item30.Source_IPAddress = "61.191.53.55"
            Crawler_Blacklist_Item30.Country = "CN"
            Crawler_Blacklist_Item30.Type = "Vulnerability Checker"
            Crawler_Blacklist_Item30.Notes = "Comes from Hefai China, Checking web sites for hacking"

            Dim Crawler_Blacklist_Item3 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item3.AgentName = "Toata dragostea mea pentru diavola"
            Crawler_Blacklist_Item3.Source_IPAddress = "67.223.224.71"
            Crawler_Blacklist_Item3.Country = "FR"
            Crawler_Blacklist_Item3.Type = "Email Harvester, Statisitc Harvester, Log Harvester"
            Crawler_Blacklist_Item3.Notes = "Worldwide, FR,KR,CN,IN,US Email Different source locations look for different items"

            Dim Crawler_Blacklist_Item4 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item4.AgentName = "DataCha0s/2.0"
            Crawler_Blacklist_Item4.Source_IPAddress = "66.90.103.116"
            Crawler_Blacklist_Item4.Country = "US"
            Crawler_Blacklist_Item4.Type = "Email Harvester"
            Crawler_Blacklist_Item4.Notes = "Suspect it pirates a server and takes over, spreading itself."

            Dim Crawler_Blacklist_Item5 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item5.AgentName = "Wget/1.10.2 (Red Hat modified)"
            Crawler_Blacklist_Item5.Source_IPAddress = "61.146.233.114"
            Crawler_Blacklist_Item5.Country = "CN"
            Crawler_Blacklist_Item5.Type = "Virtual Web Server Exploitation"
            Crawler_Blacklist_Item5.Notes = "Huazhou, China - Someone using CentOS Linux and WGet in China"

            Dim Crawler_Blacklist_Item6 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item6.AgentName = "webcollage/1.135a"
            Crawler_Blacklist_Item6.Source_IPAddress = "92.240.68.153"
            Crawler_Blacklist_Item6.Country = "LV"
            Crawler_Blacklist_Item6.Type = "Unknown"
            Crawler_Blacklist_Item6.Notes = "Riga Latvia - Someone spoofing Webcollage.com"

            Dim Crawler_Blacklist_Item7 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item7.AgentName = "Microsoft URL Control - 6.01.9782"
            Crawler_Blacklist_Item7.Source_IPAddress = "66.246.252.122"
            Crawler_Blacklist_Item7.Country = "US"
            Crawler_Blacklist_Item7.Type = "Email Spammer"
            Crawler_Blacklist_Item7.Notes = "Someone looking for email form to spread spam"

            Dim Crawler_Blacklist_Item8 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item8.AgentName = "POE-Component-Client-HTTP/0.65 (perl; N; POE; en; rv:0.650000)"
            Crawler_Blacklist_Item8.Source_IPAddress = "58.61.164.141"
            Crawler_Blacklist_Item8.Country = "US"
            Crawler_Blacklist_Item8.Type = "Word Research"
            Crawler_Blacklist_Item8.Notes = "Some type of word research crawler"

            Dim Crawler_Blacklist_Item9 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item9.AgentName = "Mozilla/5.0 (compatible; DBLBot/1.0; http://www.dontbuylists.com/)"
            Crawler_Blacklist_Item9.Source_IPAddress = "195.128.18.18"
            Crawler_Blacklist_Item9.Country = "UA"
            Crawler_Blacklist_Item9.Type = "Unknown"
            Crawler_Blacklist_Item9.Notes = "Comes out of Russia or Kiev Ukraine. Intentions are unknown"

            Dim Crawler_Blacklist_Item10 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item10.AgentName = "Gaisbot/3.0 (robot06@gais.cs.ccu.edu.tw; http://gais.cs.ccu.edu.tw/robot.php)"
            Crawler_Blacklist_Item10.Source_IPAddress = "122.147.76.69"
            Crawler_Blacklist_Item10.Country = "TW"
            Crawler_Blacklist_Item10.Type = "Educational"
            Crawler_Blacklist_Item10.Notes = "Global Area Information Servers - Search enginge crawler of the National Chung Cheng University Taiwan"

            Dim Crawler_Blacklist_Item12 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item12.AgentName = "Mozilla/5.0 (Windows; U; Windows NT 5.1; fr; rv:1.8.1) VoilaBot BETA 1.2 (support.voilabot@orange-ftgroup.com)"
            Crawler_Blacklist_Item12.Source_IPAddress = "193.252.149.14"
            Crawler_Blacklist_Item12.Country = "FR"
            Crawler_Blacklist_Item12.Type = "Spambot"
            Crawler_Blacklist_Item12.Notes = "Comes from Moulineaux France, Voila is the provider for Wanadoo"

            Dim Crawler_Blacklist_Item13 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item13.AgentName = "WordPress/2.7"
            Crawler_Blacklist_Item13.Source_IPAddress = "174.132.166.162"
            Crawler_Blacklist_Item13.Country = "US"
            Crawler_Blacklist_Item13.Type = "Spambot"
            Crawler_Blacklist_Item13.Notes = "Comes from Houston Texas, No idea what this bots intentions are"

            Dim Crawler_Blacklist_Item14 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item14.AgentName = "NV32ts"
            Crawler_Blacklist_Item14.Source_IPAddress = "200.175.50.37"
            Crawler_Blacklist_Item14.Country = "BR"
            Crawler_Blacklist_Item14.Type = "SQL Injector"
            Crawler_Blacklist_Item14.Notes = "Comes from Curitiba Brazil, This bots tries to inject SQL Statements"

            Dim Crawler_Blacklist_Item15 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item15.AgentName = "panscient.com"
            Crawler_Blacklist_Item15.Source_IPAddress = "38.100.8.50"
            Crawler_Blacklist_Item15.Country = "US"
            Crawler_Blacklist_Item15.Type = "Vertical Search Engines"
            Crawler_Blacklist_Item15.Notes = "Comes from Washington DC, but is an Australian company."

            Dim Crawler_Blacklist_Item16 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item16.AgentName = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1)"
            Crawler_Blacklist_Item16.Source_IPAddress = "208.64.29.146"
            Crawler_Blacklist_Item16.Country = "US"
            Crawler_Blacklist_Item16.Type = "Vertical Search Engines"
            Crawler_Blacklist_Item16.Notes = "Comes from Las Vegas Nevada, Just crawling a little too much for my liking"

            Dim Crawler_Blacklist_Item17 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item17.AgentName = "Get query results"
            Crawler_Blacklist_Item17.Source_IPAddress = "75.17.54.30"
            Crawler_Blacklist_Item17.Country = "US"
            Crawler_Blacklist_Item17.Type = "SQL Injector"
            Crawler_Blacklist_Item17.Notes = "Comes from San Jose CA, Trying to inject SQL Commands to database"

            Dim Crawler_Blacklist_Item18 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item18.AgentName = "Lynx/2.8.5rel.1 libwww-FM/2.14 SSL-MM/1.4.1 OpenSSL/0.9.8b"
            Crawler_Blacklist_Item18.Source_IPAddress = "64.182.124.212"
            Crawler_Blacklist_Item18.Country = "US"
            Crawler_Blacklist_Item18.Type = "Unknown"
            Crawler_Blacklist_Item18.Notes = "Comes from Knoxville TN, looked at 1 page, that's it"

            Dim Crawler_Blacklist_Item19 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item19.AgentName = "Mozilla/4.0"
            Crawler_Blacklist_Item19.Source_IPAddress = "64.182.124.212"
            Crawler_Blacklist_Item19.Country = "US"
            Crawler_Blacklist_Item19.Type = "Unknown"
            Crawler_Blacklist_Item19.Notes = "Comes from Knoxville TN, looked at 1 page, that's it"

            Dim Crawler_Blacklist_Item20 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item20.AgentName = "libwww-perl/5.805"
            Crawler_Blacklist_Item20.Source_IPAddress = "200.175.50.37"
            Crawler_Blacklist_Item20.Country = "US"
            Crawler_Blacklist_Item20.Type = "Educational"
            Crawler_Blacklist_Item20.Notes = "Comes from Council Bluffs IA, Homemade perl crawler"

            Dim Crawler_Blacklist_Item21 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item21.AgentName = "Microsoft URL Control - 6.01.9782"
            Crawler_Blacklist_Item21.Source_IPAddress = "66.246.252.122"
            Crawler_Blacklist_Item21.Country = "US"
            Crawler_Blacklist_Item21.Type = "Unknown"
            Crawler_Blacklist_Item21.Notes = "Comes from NY NY, I suspect it to be a email harvester"

            Dim Crawler_Blacklist_Item22 As New CrawlerBlacklistDataCrawlerBlacklistRecord
            Crawler_Blacklist_Item22.AgentName = "Mozilla/5.0 (compatible; DBLBot/1.0; +http://www.dontbuylists.com/)"
            Crawler_Blacklist_Item22.Source_IPAddress = "195.128.18.18"
            Crawler_Blacklist_Item22.Country = "UA"
            Crawler_Blacklist_Item22.Type = "Email Harvester"
            Crawler_Blacklist_Item22.Notes = "Comes from Misto Ukraine, Don't buy list sounds fishy, claims to be an american company"

            ' Slot order is matching order. check_Crawler_BlackList_Rampart walks the array from
            ' index 0 and stops at the first agent string equal to the request's, so for a
            ' duplicated agent the lower slot wins. For example, "Microsoft URL Control -
            ' 6.01.9782" sits in slot 13 with Type "Email Spammer" and again in slot 26 with Type
            ' "Unknown", so a request with that agent is journalled with the slot-13 values. Slot
            ' 26's values are never used for it.
            Crawler_Blacklist(0) = Crawler_Blacklist_Item1
            Crawler_Blacklist(1) = Crawler_Blacklist_Item2
            Crawler_Blacklist(2) = Crawler_Blacklist_Item11
            Crawler_Blacklist(3) = Crawler_Blacklist_Item25
            Crawler_Blacklist(4) = Crawler_Blacklist_Item26
            Crawler_Blacklist(5) = Crawler_Blacklist_Item27
            Crawler_Blacklist(6) = Crawler_Blacklist_Item28
            Crawler_Blacklist(7) = Crawler_Blacklist_Item29
            Crawler_Blacklist(8) = Crawler_Blacklist_Item30
            Crawler_Blacklist(9) = Crawler_Blacklist_Item3
            Crawler_Blacklist(10) = Crawler_Blacklist_Item4
            Crawler_Blacklist(11) = Crawler_Blacklist_Item5
            Crawler_Blacklist(12) = Crawler_Blacklist_Item6
            Crawler_Blacklist(13) = Crawler_Blacklist_Item7
            Crawler_Blacklist(14) = Crawler_Blacklist_Item8
            Crawler_Blacklist(15) = Crawler_Blacklist_Item9
            Crawler_Blacklist(16) = Crawler_Blacklist_Item10
            Crawler_Blacklist(17) = Crawler_Blacklist_Item12
            Crawler_Blacklist(18) = Crawler_Blacklist_Item13
            Crawler_Blacklist(19) = Crawler_Blacklist_Item14
            Crawler_Blacklist(20) = Crawler_Blacklist_Item15
            Crawler_Blacklist(21) = Crawler_Blacklist_Item16
            Crawler_Blacklist(22) = Crawler_Blacklist_Item17
            Crawler_Blacklist(23) = Crawler_Blacklist_Item18
            Crawler_Blacklist(24) = Crawler_Blacklist_Item19
            Crawler_Blacklist(25) = Crawler_Blacklist_Item20
            Crawler_Blacklist(26) = Crawler_Blacklist_Item21
            Crawler_Blacklist(27) = Crawler_Blacklist_Item22

            rootObject.CrawlerBlacklistRecord = Crawler_Blacklist

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(CrawlerBlacklistData))
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds RampartRecord.xml with one entry that repeats blacklist slot 0's agent, country, type
    ''' and notes, together with a Count field. The file is written with the same
    ''' truncate-then-serialize steps as the other seed writers and fails the same way, logged and
    ''' without a file.
    ''' </summary>
    Private Sub make_RampartRecord_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartRecord.xml")

            Dim rootObject As New RampartData
            rootObject.Version = "2.0.0"

            Dim Rampart_Record(0) As RampartDataRampartRecord

            Dim Rampart_Record_Item10 As New RampartDataRampartRecord
            Rampart_Record_Item10.AgentName = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            Rampart_Record_Item10.Source_IPAddress = "91.205.124.9"
            Rampart_Record_Item10.Country = "RU"
            Rampart_Record_Item10.Type = "Email Harvester"
            Rampart_Record_Item10.Notes = "Unknown intent, but suspected to be a email harvester"
            ' The seeded entry starts with Count 1, the same starting value as the one non-zero
            ' counter in CrawlerCount.xml.
            Rampart_Record_Item10.Count = 1

            Rampart_Record(0) = Rampart_Record_Item10

            rootObject.RampartRecord = Rampart_Record

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(RampartData))
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds RampartJournal.xml with a single entry. It holds the blacklist slot 0 agent, repeated
    ''' in both AgentName and Raw_Data_Encoded, along with its address, country, type and notes, and
    ''' the date and time at which the file was created.
    ''' </summary>
    Private Sub make_RampartJournal_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim mydate As Date
            ' A String assigned to a Date is converted by VB at run time (the file compiles with
            ' Option Strict off). So the "yyyy-MM-dd" text becomes a Date at midnight of the
            ' current day. How that Date appears in the XML depends on the type of the record
            ' class's Date property, which the serializer follows.
            mydate = DateTime.Now.ToString("yyyy-MM-dd")

            Dim mytime As Date
            ' Converting time-only text gives a Date on the default date of year 1, carrying the
            ' current time of day, so only its time part means anything. Together, the two values
            ' split one moment into a date part and a time part, read from two separate Now calls.
            mytime = DateTime.Now.ToString("HH:mm:ss")

            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/RampartJournal.xml")

            ' Unlike the other seed types, these come from the HKB_Project.Rampart namespace and
            ' are named in full here. The serializer built further down must be for this same
            ' class; serializing an object with a serializer for a different type throws
            ' InvalidOperationException, which the Catch logs.
            Dim rootObject As New HKB_Project.Rampart.RampartJournal
            rootObject.Version = "2.0.0"

            Dim Rampart_Journal(0) As HKB_Project.Rampart.RampartJournalRampartRecord

            Dim Rampart_Journal_Item10 As New HKB_Project.Rampart.RampartJournalRampartRecord
            Rampart_Journal_Item10.AgentName = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            ' The seed stores the plain agent text in Raw_Data_Encoded. In
            ' searchCrawler_Detection, the value passed first to update_RampartJournal is the
            ' decoded agent in the Java and blank-agent branches, and the lowercased, undecoded
            ' agent on the blacklist path.
            Rampart_Journal_Item10.Raw_Data_Encoded = "Yanga WorldSearch Bot v1.1/beta (http://www.yanga.co.uk/)"
            Rampart_Journal_Item10.Source_IPAddress = "91.205.124.9"
            Rampart_Journal_Item10.Country = "RU"
            Rampart_Journal_Item10.Type = "Email Harvester"
            Rampart_Journal_Item10.Notes = "Unknown intent, but suspected to be a email harvester"
            Rampart_Journal_Item10.Date = mydate
            Rampart_Journal_Item10.Time = mytime

            Rampart_Journal(0) = Rampart_Journal_Item10

            rootObject.RampartRecord = Rampart_Journal

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(HKB_Project.Rampart.RampartJournal))
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds SearchBotJournel.xml with a single sample crawler visit to the site root, stamped at
    ''' creation time. The field set lines up with the seven values searchCrawler_Detection passes
    ''' to add_SearchBotJournel_Element, plus a visit date and a visit time.
    ''' </summary>
    Private Sub make_SearchBotJournel_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotJournel.xml")

            Dim rootObject As New SearchBot_Journel
            rootObject.Version = "2.0.0"

            Dim SearchBotRecord(0) As SearchBot_JournelSearchBot_Record

            Dim Search_Bot_Record_Item2 As New SearchBot_JournelSearchBot_Record
            Search_Bot_Record_Item2.Bot_Name = "GoogleBot"
            Search_Bot_Record_Item2.Bot_Name_Version = "GoogleBot"
            Search_Bot_Record_Item2.Bot_Version = "2.1"
            Search_Bot_Record_Item2.Bot_Help_Url = "http://www.google.com/bot.html"
            ' Here the date and time are kept as formatted strings taken directly from
            ' DateTime.Now, unlike the Rampart journal seed, which first converts them to Date
            ' values.
            Search_Bot_Record_Item2.Visit_Date = DateTime.Now.ToString("yyyy-MM-dd")
            Search_Bot_Record_Item2.Visit_Time = DateTime.Now.ToString("HH:mm:ss")
            Search_Bot_Record_Item2.Landing_Page = "/"
            Search_Bot_Record_Item2.RawData = "mozilla/5.0 (compatible; googlebot/2.1; +http://www.google.com/bot.html)"
            Search_Bot_Record_Item2.Source_IPAddress = "66.249.71.150"

            SearchBotRecord(0) = Search_Bot_Record_Item2

            rootObject.SearchBot_Record = SearchBotRecord

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(SearchBot_Journel))
            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds SearchBotRecord.xml with one record per known crawler variant, 34 in all. Each record
    ''' holds a name, name-version, version, help address, TotalCount, Frequency and an array of
    ''' visits, which here always contains exactly one placeholder visit. The file is written with
    ''' the same truncate-then-serialize steps as the other seed writers.
    ''' </summary>
    Private Sub make_SearchBotRecord_XMLFile()
        Dim FSO As StreamWriter = Nothing

        Try
            ' Both values are read once and shared by all 34 records, so every seeded visit
            ' carries the same date and the same time. They go through the same String-to-Date
            ' conversion as in the Rampart journal seed.
            Dim myDate As Date = DateTime.Now.ToString("yyyy-MM-dd")
            Dim myTime As Date = DateTime.Now.ToString("HH:mm:ss")

            Dim FilePath As String = Nothing
            FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/SearchBotRecord.xml")

            Dim rootObject As New SearchBot_Record_Data
            rootObject.Version = "2.0.0"

            ' Upper bound 33 gives 34 slots, filled 0 to 33 further down. Adding a crawler means
            ' raising this bound and adding an assignment; otherwise the record is built but never
            ' written, or the extra assignment throws IndexOutOfRangeException and the Catch
            ' leaves the file unwritten.
            Dim SearchBotRecord(33) As SearchBot_Record_DataSearchbot_Record
            Dim Bot_VisitArray(0) As SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' This first visit object goes to the first (Alexa) record only. After each record
            ' takes its visit, Bot_Visit is replaced with a fresh object, so no two records share
            ' one visit instance.
            Dim Bot_Visit As New SearchBot_Record_DataSearchbot_RecordBot_VisitData
            Bot_VisitArray(0) = Bot_Visit

            Dim Search_Bot_Record_Item1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item1
                .Bot_Name = "Alexa"
                .Bot_NameVersion = "Alexa"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.alexa.com/site/help/webmasters"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = "ia_archiver (+http://www.alexa.com/site/help/webmasters; crawler@alexa.com)"
            Bot_Visit.Source_IPAddress = "67.202.54.191"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            ' The first record is the only one seeded with a real-looking agent string and
            ' PageCount 1. Every later seed has an empty RawData, a placeholder address and
            ' PageCount 0, while Landing_Page is "/" throughout.
            Bot_Visit.PageCount = 1
            ' The braces build a new one-element array around the current visit object, so each
            ' record owns its own Bot_VisitData array holding one visit.
            Search_Bot_Record_Item1.Bot_VisitData = {Bot_Visit}
            ' Without this New, the next record's assignments would change the object already
            ' attached to this record. Here that would overwrite the Alexa visit's agent string
            ' and its PageCount of 1 with the placeholder values that follow.
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item2 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item2
                .Bot_Name = "AOL"
                .Bot_NameVersion = "AOL"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.aol.com"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item2.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item11 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item11
                .Bot_Name = "Ask"
                .Bot_NameVersion = "Ask Jeeves/Teoma"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://about.ask.com/en/docs/about/webmasters.shtml"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item11.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item12 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item12
                .Bot_Name = "Baidu"
                .Bot_NameVersion = "BaiduSpider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.baidu.com/search/spider.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item12.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item4 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item4
                .Bot_Name = "cuil"
                .Bot_NameVersion = "Twiceler"
                .Bot_Version = "0.9"
                .Bot_HelpUrl = "http://www.cuil.com/twiceler/robot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item4.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item5 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item5
                .Bot_Name = "entireweb"
                .Bot_NameVersion = "Speedy Spider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.entireweb.com/about/search_tech/speedy_spider/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item5.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item6 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item6
                .Bot_Name = "Exalead"
                .Bot_NameVersion = "Exabot"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.exabot.com/go/robot"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item6.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item18 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item18
                .Bot_Name = "Excite"
                .Bot_NameVersion = "ArchiTextSpider"
                .Bot_Version = "2.0"
                .Bot_HelpUrl = "http://www.excite.com"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item18.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item28 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item28
                .Bot_Name = "Gigablast"
                .Bot_NameVersion = "Gigabot"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.gigablast.com/spider.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item28.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item29 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item29
                ' Several records share the Bot_Name "Google" and differ only in Bot_NameVersion
                ' (AdsBot-Google, Google-Image, GoogleBot-Sitemaps, GoogleBot-Mobile, GoogleBot).
                ' A lookup by Bot_Name alone cannot tell them apart. The detection branches pass
                ' both values on, so both are available to tell the variants apart.
                .Bot_Name = "Google"
                .Bot_NameVersion = "AdsBot-Google"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item29.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item3 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item3
                .Bot_Name = "Google"
                .Bot_NameVersion = "Google-Image"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item3.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item16 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item16
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot-Sitemaps"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item16.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item17 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item17
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot-Mobile"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item17.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item19 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item19
                .Bot_Name = "Google"
                .Bot_NameVersion = "GoogleBot"
                .Bot_Version = "2.1"
                .Bot_HelpUrl = "http://www.google.com/bot.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item19.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item31 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item31
                .Bot_Name = "Microsoft Bing"
                .Bot_NameVersion = "MSNBot"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item31.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item32 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item32
                .Bot_Name = "Microsoft Bing Media"
                .Bot_NameVersion = "MSNBot-Media"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item32.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item33 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item33
                .Bot_Name = "Microsoft Bing Products"
                .Bot_NameVersion = "MSNBot-Products"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.msn.com/msnbot.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item33.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item20 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item20
                .Bot_Name = "SearchMe"
                .Bot_NameVersion = "Charlotte"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://www.searchme.com/support/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item20.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item5_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item5_1
                .Bot_Name = "Shopwiki"
                .Bot_NameVersion = "ShopWiki"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.shopwiki.com/wiki/Help/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item5_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item6_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item6_1
                .Bot_Name = "Sogou"
                .Bot_NameVersion = "Sogou Web Spider"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://www.sogou.com/docs/help/webmasters.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item6_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item8_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item8_1
                .Bot_Name = "Soso"
                .Bot_NameVersion = "Sosospider"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://help.soso.com/webspider.htm"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item8_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item9_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item9_1
                ' The ten records named "Yahoo", slots 21 to 30 further down, likewise share one
                ' Bot_Name and are told apart only by Bot_NameVersion. Three of them also share a
                ' help address.
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo!-AdCrawler"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/yahoo_adcrawler"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item9_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item10_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item10_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! Slurp"
                .Bot_Version = "3.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item10_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item11_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item11_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! DE Slurp"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item11_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item12_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item12_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-SRD"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-27.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item12_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item13_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item13_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-BSC"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-15.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item13_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item14_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item14_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Y!J-MBS"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.co.jp/help/jp/search/indexing/indexing-15.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item14_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item15_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item15_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! Slurp China"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://misc.yahoo.com.cn/help.html"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item15_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item16_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item16_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo! SearchMonkey"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://developer.yahoo.com/searchmonkey/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item16_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item17_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item17_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "Yahoo-Blogs"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item17_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item19_1 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item19_1
                .Bot_Name = "Yahoo"
                .Bot_NameVersion = "YahooFeedSeeker"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/yahoo_adcrawler"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item19_1.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item22 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item22
                ' This record pairs the Bot_Name "FAST" with the name-version "Verizon
                ' Superpages", the same pair that the "verizon superpages" detection branch sends
                ' on.
                .Bot_Name = "FAST"
                .Bot_NameVersion = "Verizon Superpages"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://help.yahoo.com/help/us/ysearch/slurp"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item22.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item23 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item23
                .Bot_Name = "Yandex"
                .Bot_NameVersion = "Yandex"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.yandex.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item23.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            Dim Search_Bot_Record_Item24 As New SearchBot_Record_DataSearchbot_Record
            With Search_Bot_Record_Item24
                .Bot_Name = "Yandex Media"
                .Bot_NameVersion = "YandexMedia"
                .Bot_Version = "1.0"
                .Bot_HelpUrl = "http://search.yandex.com/"
                .TotalCount = 0
                .Frequency = "N/A"
            End With
            Bot_Visit.Landing_Page = "/"
            Bot_Visit.RawData = ""
            Bot_Visit.Source_IPAddress = "0.0.0.0"
            Bot_Visit.Visit_Date = myDate
            Bot_Visit.Visit_Time = myTime
            Bot_Visit.PageCount = 0
            Search_Bot_Record_Item24.Bot_VisitData = {Bot_Visit}
            Bot_Visit = New SearchBot_Record_DataSearchbot_RecordBot_VisitData

            ' Slot order here is the order in the file. It runs alphabetically by Bot_Name, except
            ' that FAST sits in slot 31 between the Yahoo and Yandex groups. As elsewhere, the
            ' variable name suffixes do not follow slot order.
            SearchBotRecord(0) = Search_Bot_Record_Item1
            SearchBotRecord(1) = Search_Bot_Record_Item2
            SearchBotRecord(2) = Search_Bot_Record_Item11
            SearchBotRecord(3) = Search_Bot_Record_Item12
            SearchBotRecord(4) = Search_Bot_Record_Item4
            SearchBotRecord(5) = Search_Bot_Record_Item5
            SearchBotRecord(6) = Search_Bot_Record_Item6
            SearchBotRecord(7) = Search_Bot_Record_Item18
            SearchBotRecord(8) = Search_Bot_Record_Item28
            SearchBotRecord(9) = Search_Bot_Record_Item29
            SearchBotRecord(10) = Search_Bot_Record_Item3
            SearchBotRecord(11) = Search_Bot_Record_Item16
            SearchBotRecord(12) = Search_Bot_Record_Item17
            SearchBotRecord(13) = Search_Bot_Record_Item19
            SearchBotRecord(14) = Search_Bot_Record_Item31
            SearchBotRecord(15) = Search_Bot_Record_Item32
            SearchBotRecord(16) = Search_Bot_Record_Item33
            SearchBotRecord(17) = Search_Bot_Record_Item20
            SearchBotRecord(18) = Search_Bot_Record_Item5_1
            SearchBotRecord(19) = Search_Bot_Record_Item6_1
            SearchBotRecord(20) = Search_Bot_Record_Item8_1
            SearchBotRecord(21) = Search_Bot_Record_Item9_1
            SearchBotRecord(22) = Search_Bot_Record_Item10_1
            SearchBotRecord(23) = Search_Bot_Record_Item11_1
            SearchBotRecord(24) = Search_Bot_Record_Item12_1
            SearchBotRecord(25) = Search_Bot_Record_Item13_1
            SearchBotRecord(26) = Search_Bot_Record_Item14_1
            SearchBotRecord(27) = Search_Bot_Record_Item15_1
            SearchBotRecord(28) = Search_Bot_Record_Item16_1
            SearchBotRecord(29) = Search_Bot_Record_Item17_1
            SearchBotRecord(30) = Search_Bot_Record_Item19_1
            SearchBotRecord(31) = Search_Bot_Record_Item22
            SearchBotRecord(32) = Search_Bot_Record_Item23
            SearchBotRecord(33) = Search_Bot_Record_Item24

            rootObject.Searchbot_Record = SearchBotRecord

            Dim mySerializer As XmlSerializer = Nothing
            mySerializer = New XmlSerializer(GetType(SearchBot_Record_Data))

            FSO = New System.IO.StreamWriter(FilePath)
            mySerializer.Serialize(FSO, rootObject)

            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

        Catch ex As Exception
            If FSO IsNot Nothing Then
                FSO.Close()
            End If
            If FSO IsNot Nothing Then
                FSO.Dispose()
            End If
            If FSO IsNot Nothing Then
                FSO = Nothing
            End If

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the request's agent in the blacklist file. m_Crawler_AgentName is compared with
    ''' each record's AgentName. On the first equal one, the method calls update_RampartJournal with
    ''' m_Raw_Data_Encoded and that record's agent, address, country, type and notes, then returns
    ''' True. It returns False when nothing matches and, usually, when reading fails; a failure is
    ''' logged. The file is read and deserialized again on every call.
    ''' </summary>
    Private Function check_Crawler_BlackList_Rampart(ByVal m_Raw_Data_Encoded As String, ByVal m_Crawler_AgentName As String, ByVal m_Source_IPAddress As String) As Boolean
        Dim Result As Boolean = False
        Dim Found As Boolean = False
        Dim serviceReader As StreamReader = Nothing

        Try
            Dim myXMLDataPath As String = Nothing
            ' Nothing read here is kept between requests, so an edit to the blacklist file takes
            ' effect on the very next request that reaches this check.
            myXMLDataPath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/CrawlerBlackList.xml")

            Dim nodeCount As Integer = 0
            Dim x As Integer = 0

            Dim serializer As XmlSerializer = Nothing
            serializer = New XmlSerializer(GetType(CrawlerBlacklistData))

            ' These events fire for elements or attributes that the class has no member for.
            ' XmlSerializer skips such content either way, and the handlers below only receive
            ' notice of it, so extra content in the file does not stop deserialization.
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            serviceReader = New StreamReader(myXMLDataPath)

            Dim myCrawlerBlacklistData As New CrawlerBlacklistData
            ' Deserialize throws InvalidOperationException when the file is not well-formed XML or
            ' its root does not match CrawlerBlacklistData. The Catch then logs the error and the
            ' method returns False, so with a damaged blacklist no agent is blocked by this check.
            myCrawlerBlacklistData = CType(serializer.Deserialize(serviceReader), CrawlerBlacklistData)

            ' Closed right after reading, so the file is not held open while the loop runs and
            ' while the journal is updated below.
            If serviceReader IsNot Nothing Then serviceReader.Close()

            Dim Version As String = myCrawlerBlacklistData.Version

            Dim myCrawler_Blacklist() As CrawlerBlacklistDataCrawlerBlacklistRecord
            myCrawler_Blacklist = myCrawlerBlacklistData.CrawlerBlacklistRecord

            ' GetLength(0) is the number of records read. With an empty array it is 0, the loop
            ' runs zero times (0 To -1), and Result stays False.
            nodeCount = myCrawler_Blacklist.GetLength(0)

            Dim Item_AgentName As String = Nothing
            Dim Item_Source_IPAddress As String = Nothing
            Dim Item_Country As String = Nothing
            Dim Item_Type As String = Nothing
            Dim Item_Notes As String = Nothing

            For x = 0 To (nodeCount - 1)

                ' Only the list side is trimmed and lowercased. The request side is passed in
                ' untrimmed, so a request agent with leading or trailing spaces does not equal a
                ' list entry that lacks them. A record with no AgentName throws
                ' NullReferenceException here, which ends the scan in the Catch, with Result False
                ' as set on the previous pass.
                Item_AgentName = myCrawler_Blacklist(x).AgentName.Trim().ToLower()
                Item_Source_IPAddress = myCrawler_Blacklist(x).Source_IPAddress
                Item_Country = myCrawler_Blacklist(x).Country
                Item_Type = myCrawler_Blacklist(x).Type
                Item_Notes = myCrawler_Blacklist(x).Notes

                ' String.Compare with ignoreCase True returns 0 only when the whole strings are
                ' equal under the current culture's case rules; containing a listed string is not
                ' enough. For example, slot 24 holds the bare "Mozilla/4.0", which matches only a
                ' request whose decoded agent is exactly that text in any case, not a full browser
                ' agent that begins with it.
                If (String.Compare(m_Crawler_AgentName, Item_AgentName, True) = 0) Then
                    Result = True
                    Exit For
                End If
                ' Reset on every pass, so after the loop Result is True only if the Exit For was
                ' taken. The Item_ variables then hold the matched record's values. After a miss
                ' they hold the last record's values, and they are not used.
                Result = False
            Next

            ' The journal entry receives the matched record's own address, country, type and
            ' notes, and its agent name in the trimmed, lowercase form produced above.
            If (Result = True) Then
                'Add a journel entry
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_Rampart_Journal_Proc
                myAddCrawlerData.update_RampartJournal(m_Raw_Data_Encoded, Item_AgentName, Item_Source_IPAddress,
                                                       Item_Country, Item_Type, Item_Notes)

            End If

            If serviceReader IsNot Nothing Then serviceReader.Close()
            If serviceReader IsNot Nothing Then serviceReader.Dispose()
            If serviceReader IsNot Nothing Then serviceReader = Nothing

        Catch ex As Exception
            ' If Deserialize failed, the reader is still open at this point, so it is closed here
            ' before the error is logged.
            If serviceReader IsNot Nothing Then serviceReader.Close()
            If serviceReader IsNot Nothing Then serviceReader.Dispose()
            If serviceReader IsNot Nothing Then serviceReader = Nothing

            Dim myErr As String = ex.Message.ToString()
            Dim myStack As String = ex.StackTrace.ToString()
            'Record the Error
            record_CaptureCrawlerClass_Error(myErr, myStack)
        End Try

        ' True means a list entry matched. If update_RampartJournal throws after the match, Result
        ' is already True, so the error is logged and the caller still blocks the request.
        Return Result
    End Function

    ''' <summary>
    ''' Per-request entry point. After seeding the data files it reads the request, then tests the
    ''' patterns one by one. The first crawler pattern that matches records the visit and returns
    ''' True, so later patterns never see that request, and a specific pattern must sit above any
    ''' shorter pattern contained in it (msnbot-media and msnbot-products above plain msnbot, for
    ''' example). Java agents, agents of at most one character and blacklisted agents are blocked
    ''' with a 500 response. For an ordinary browser nothing is recorded and the result is False.
    ''' </summary>
    Public Function searchCrawler_Detection() As Boolean
        Dim SaveResults As Boolean = False

        Dim m_SearchBot_Name As String = ""
        ' Declared as Object rather than String, but only string values are ever stored in it. It
        ' is handed unchanged to the journal and record helpers.
        Dim m_SearchBot_NameVersion As Object = ""
        Dim m_SearchBot_Version As String = ""
        ' All the bot fields start as empty strings. A branch that sets no default and finds
        ' nothing in the agent text therefore passes "" on for that field rather than Nothing.
        Dim m_SearchBot_Help_URL As String = ""

        Dim m_SiteCurrentPage As String = ""
        Dim m_SiteQueryString As String = ""
        Dim m_RawData_Encoded As String = ""
        Dim m_RawData_Decoded As String = ""
        Dim m_Source_IPAddress As String = ""

        ' Set True before any journal or response call in the three blocking branches. The Catch
        ' uses it to keep the expected abort from Response.End, and any other failure raised
        ' inside those branches, out of the error log.
        Dim RampartBI As Boolean = False
        Dim isCrawler_Found As Boolean = False

        Dim myHKB_CaptureCrawlerClass As New HKB_Capture_Crawler_Class
        ' Called before the Try, so an exception escaping it, since its existence checks are not
        ' guarded, is not logged here and reaches whoever called this method.
        check_For_FilesAndFolders()

        Try
            Dim myContext As HttpContext = HttpContext.Current

            ' Concatenating "" turns a missing header (Nothing) into an empty string, so ToLower
            ' never meets Nothing. This lowercased, undecoded copy is used in one place only: the
            ' blacklist check further down, as the raw data it journals.
            m_RawData_Encoded = (myContext.Request.ServerVariables("http_user_agent") & "").ToLower()
            ' UrlDecode turns "+" into a space and %xx sequences into characters, and every
            ' pattern test and helper call below uses this decoded form in its original case. For
            ' example, an agent sent as "Mozilla/4.0+(compatible;+MSIE+4.01;+Windows+95)" reaches
            ' the patterns and the blacklist comparison as "Mozilla/4.0 (compatible; MSIE 4.01;
            ' Windows 95)".
            m_RawData_Decoded = myContext.Server.UrlDecode(myContext.Request.ServerVariables("http_user_agent") & "")
            ' UserHostAddress is the address of the immediate connection, so when requests pass
            ' through a proxy it is the proxy's address that is recorded and journalled.
            m_Source_IPAddress = myContext.Request.UserHostAddress.ToString()

            If Not (myContext.Request.ServerVariables("SERVER_NAME") Is Nothing) Then
                m_SiteCurrentPage += "http://" + myContext.Request.ServerVariables("SERVER_NAME")

                If Not (myContext.Request.ServerVariables("URL") Is Nothing) Then
                    m_SiteCurrentPage += myContext.Request.ServerVariables("URL")

                    If Not (myContext.Request.QueryString Is Nothing) Then
                        m_SiteQueryString = myContext.Request.QueryString.ToString()
                        ' An empty query string adds nothing, so no bare "?" is left at the end of
                        ' the page address.
                        If Not (m_SiteQueryString = "") Then
                            m_SiteCurrentPage += "?" + m_SiteQueryString
                        End If
                    End If
                End If
            End If

            Dim i As Integer = 0

            Dim BotName As String = Nothing
            i = 0

            Dim RegEx_statement As String = Nothing
            Dim RegEx_Match As String = Nothing
            Dim m_Pattern_Match As String = Nothing

            ' First test in the chain. "alexa" matches anywhere in the decoded agent, ignoring
            ' case, including inside an embedded address. Each crawler branch below has the same
            ' outline: fix the name and name-version, start from a default version and help
            ' address, refine both from the agent text, then make four recording calls and return
            ' True.
            If Regex.IsMatch(m_RawData_Decoded, "alexa", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Alexa"
                m_SearchBot_NameVersion = "Alexa"
                m_SearchBot_Version = "1.0"

                ' The version pattern is a digit, any single character, then a digit, because the
                ' dot is not escaped. Matches finds non-overlapping hits from left to right. For
                ' "mozilla/5.0 (compatible; bot/2.1)" the hits are "5.0" and "2.1". For "bot/10.5"
                ' the only hit is "0.5", since the attempt starting at "1" fails on the third
                ' character.
                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                ' Two hits take the second, one hit takes the first, and no hits keeps the default
                ' set above. With three or more hits the first is taken: in "Mozilla/5.0 (Windows
                ' NT 6.1) Bot/2.1" the three hits "5.0", "6.1" and "2.1" give "5.0", the browser
                ' token rather than the bot's own number.
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                ' Only a non-empty match replaces the help address, so a preset address survives
                ' when the agent carries none. A match is stored lowercased.
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                ' Because the path class accepts ")", an address at the end of a parenthesised
                ' agent would end with ")". This strips every ")" from the help address, not only
                ' a trailing one. An address followed by "; " before the next word keeps its ";",
                ' because ";" is in the class and the space stops the match.
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                ' The four calls run in this order, each on a freshly constructed helper: the
                ' agent record first, then the per-engine counter, then the journal entry, then
                ' the per-crawler record. If one throws, the later ones are skipped and the Catch
                ' logs the error; the method still returns True through its final line, because
                ' SaveResults was set beforehand.
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                ' The key must be one of the 17 Names seeded in CrawlerCount.xml. Each branch
                ' passes the key for its engine, and branches for crawlers without a counter of
                ' their own pass the shared catch-all key, other.com.
                myUpdateCrawlerCount.update_Crawler_Count("alexa.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' "aol" is tested second and matches those three letters anywhere in the decoded
            ' agent, ignoring case. Any agent containing them is recorded here and never reaches
            ' the patterns further down.
            If Regex.IsMatch(m_RawData_Decoded, "aol", RegexOptions.IgnoreCase) Then

                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "AOL"
                m_SearchBot_NameVersion = "AOL"
                m_SearchBot_Version = "1.0"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("aol.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The pattern is the full text "ask jeeves/teoma"; the slash is literal.
            If Regex.IsMatch(m_RawData_Decoded, "ask jeeves/teoma", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Ask"
                m_SearchBot_NameVersion = "Ask Jeeves/Teoma"
                m_SearchBot_Version = "2.1"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("ask.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Matches "baiduspider" anywhere. The default version 1.0 is kept only when the agent
            ' has no digit-any-digit group.
            If Regex.IsMatch(m_RawData_Decoded, "baiduspider", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Baidu"
                m_SearchBot_NameVersion = "BaiduSpider"
                m_SearchBot_Version = "1.0"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("baidu.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            If Regex.IsMatch(m_RawData_Decoded, "twiceler", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "cuil"
                m_SearchBot_NameVersion = "Twiceler"
                m_SearchBot_Version = "0.9"
                m_SearchBot_Help_URL = "http://www.cuil.com/twiceler/robot.html"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("cuil.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Recorded under the name set here but counted under the catch-all key, because this
            ' crawler has no counter of its own in CrawlerCount.xml.
            If Regex.IsMatch(m_RawData_Decoded, "speedy spider", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "EntireWeb"
                m_SearchBot_NameVersion = "Speedy Spider"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://www.entireweb.com/about/search_tech/speedy_spider/"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' This crawler has its own counter key, the sixteenth slot seeded in CrawlerCount.xml.
            If Regex.IsMatch(m_RawData_Decoded, "exabot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Exalead"
                m_SearchBot_NameVersion = "Exabot"
                m_SearchBot_Version = "1.0"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("exalead.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The default version here is 1.0, while the seeded record for this crawler says 2.0.
            ' The version sent on comes from the agent text whenever that text holds a
            ' digit-any-digit group.
            If Regex.IsMatch(m_RawData_Decoded, "architextspider", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Excite"
                m_SearchBot_NameVersion = "ArchiTextSpider"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://www.excite.com"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("excite.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' No record with this name-version is seeded in SearchBotRecord.xml. Its visits are
            ' counted under the catch-all key.
            If Regex.IsMatch(m_RawData_Decoded, "followsite", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "FollowSite"
                m_SearchBot_NameVersion = "FollowSite Bot"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://www.followsite.com/bot.html"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counted under the catch-all key, since CrawlerCount.xml has no counter for this
            ' crawler.
            If Regex.IsMatch(m_RawData_Decoded, "gigabot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "GigaBlast"
                m_SearchBot_NameVersion = "Gigabot"
                m_SearchBot_Version = "3.0"
                m_SearchBot_Help_URL = "http://www.gigablast.com/spider.html"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The Google branches set no default version, so the version stays empty when the
            ' agent has no digit-any-digit group. These specific Google patterns are tested before
            ' the general "googlebot" test, which lets each variant they catch keep its own
            ' name-version.
            If Regex.IsMatch(m_RawData_Decoded, "AdsBot-Google", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Google"
                m_SearchBot_NameVersion = "AdsBot-Google"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("google.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Matches "google-image" anywhere in the decoded agent, ignoring case, and counts
            ' under the same Google key as the other Google branches.
            If Regex.IsMatch(m_RawData_Decoded, "google-image", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Google"
                m_SearchBot_NameVersion = "Google-Image"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("google.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' As in the other Google branches, the version is left empty unless the agent supplies
            ' one, and the help address stays empty unless the agent carries an address.
            If Regex.IsMatch(m_RawData_Decoded, "google-sitemaps", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Google"
                ' The pattern tested is "google-sitemaps".
                m_SearchBot_NameVersion = "GoogleBot-Sitemaps"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("google.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Matches "google-mobile" anywhere in the decoded agent. Version and help address fall
            ' back to empty as in the other Google branches.
            If Regex.IsMatch(m_RawData_Decoded, "google-mobile", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Google"
                m_SearchBot_NameVersion = "Googlebot-Mobile"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("google.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The general Google test, reached only after the specific Google patterns above have
            ' missed. For an agent like "Mozilla/5.0 (compatible; Googlebot/2.1; +" followed by an
            ' address ending "/bot.html)", the version hits are "5.0" and "2.1", so the version is
            ' "2.1". The help address is that address, lowercased, with its ")" stripped. Name and
            ' name-version are set after the extraction here, which changes nothing, because the
            ' extraction does not read them.
            If Regex.IsMatch(m_RawData_Decoded, "googlebot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                m_SearchBot_Name = "Google"
                m_SearchBot_NameVersion = "GoogleBot"

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("google.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded,
                m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Must stay above the plain "msnbot" test, because "msnbot" is also a substring of
            ' "msnbot-media". If this branch moved below it, media crawler visits would be
            ' recorded as MSNBot.
            If Regex.IsMatch(m_RawData_Decoded, "msnbot-media", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Microsoft Bing Media"
                m_SearchBot_NameVersion = "MSNBot-Media"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("bing.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Follows the same ordering rule as the media branch: it must come before plain
            ' "msnbot", which would otherwise catch these agents first.
            If Regex.IsMatch(m_RawData_Decoded, "msnbot-products", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Microsoft Bing"
                m_SearchBot_NameVersion = "MSNBot-Products"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("bing.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Plain "msnbot" catches every msnbot agent not taken by the two variants above. For
            ' an agent "msnbot/1.1" followed only by an address without digits, there is one
            ' version hit, "1.1", which becomes the version.
            If Regex.IsMatch(m_RawData_Decoded, "msnbot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Microsoft Bing"
                m_SearchBot_NameVersion = "MSNBot"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("bing.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counts under "bing.com" and is recorded under MSNBot, the seeded record of Microsoft
            ' Bing's crawler.
            If Regex.IsMatch(m_RawData_Decoded, "bingbot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Microsoft Bing"
                m_SearchBot_NameVersion = "MSNBot"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("bing.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counted under the Bing counter key and recorded with the name "Microsoft Bing". No
            ' seeded SearchBotRecord entry carries this name-version.
            If Regex.IsMatch(m_RawData_Decoded, "renlifangbot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Microsoft Bing"
                m_SearchBot_NameVersion = "renlifangbot"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("bing.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counted under the catch-all key. The preset version 1.0 and help address are
            ' replaced by values from the agent text when the agent supplies them.
            If Regex.IsMatch(m_RawData_Decoded, "netcraft", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "NetCraft Survey"
                m_SearchBot_NameVersion = "NetCraft Survey Bot"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://news.netcraft.com/"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            If Regex.IsMatch(m_RawData_Decoded, "ruralnet", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "RuralNet"
                m_SearchBot_NameVersion = "RuralNet"
                m_SearchBot_Version = "4.5"
                m_SearchBot_Help_URL = " " & vbTab & "http://www.ruralnet.net.au"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The preset version is 0.9, while the seeded record for this crawler says 3.0. The
            ' value sent on is drawn from the agent whenever it has a digit-any-digit group.
            ' Visits count under the catch-all key.
            If Regex.IsMatch(m_RawData_Decoded, "charlotte", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "SearchMe"
                m_SearchBot_NameVersion = "Charlotte"
                m_SearchBot_Version = "0.9"
                m_SearchBot_Help_URL = "http://www.searchme.com/support/"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Needs the whole phrase "sogou web spider", spaces included. Because of the decoding
            ' above, an agent that sends "+" between the words still matches here.
            If Regex.IsMatch(m_RawData_Decoded, "sogou web spider", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Sogou"
                m_SearchBot_NameVersion = "Sogou Web Spider"
                m_SearchBot_Version = "2.0"
                m_SearchBot_Help_URL = "http://www.sogou.com"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("sogou.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counted under the catch-all key, with the name "SoSo Spider" and the name-version
            ' "Sosospider".
            If Regex.IsMatch(m_RawData_Decoded, "sosospider", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "SoSo Spider"
                m_SearchBot_NameVersion = "Sosospider"
                m_SearchBot_Version = "3.0"
                m_SearchBot_Help_URL = "http://help.soso.com/webspider.htm"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The preset version 2.3 and help address stand only when the agent supplies neither.
            ' Visits count under the catch-all key.
            If Regex.IsMatch(m_RawData_Decoded, "surveybot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "SurveyBot"
                m_SearchBot_NameVersion = "surveybot"
                m_SearchBot_Version = "2.3"
                m_SearchBot_Help_URL = "http://www.whois.sc/"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The preset help address ends with a space, which remains when the agent has no
            ' address of its own. "superpagesbot" is tested before "verizon superpages", so an
            ' agent containing both phrases is recorded here.
            If Regex.IsMatch(m_RawData_Decoded, "superpagesbot", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Verizon Superpages"
                m_SearchBot_NameVersion = "SuperPagesBot"
                m_SearchBot_Version = "0.2"
                m_SearchBot_Help_URL = "http://superpages.com "

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The "." in this pattern is a regex wildcard, so any single character between
            ' "thunderstone" and "com" matches, for example "thunderstone-com".
            If Regex.IsMatch(m_RawData_Decoded, "thunderstone.com", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Thunderstone"
                m_SearchBot_NameVersion = "Thunderstone"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://search.thunderstone.com/texis/websearch/about.html"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Counted under the Yandex key. No default version is set, so the version stays empty
            ' when the agent has no digit-any-digit group; the preset help address stands unless
            ' the agent carries one.
            If Regex.IsMatch(m_RawData_Decoded, "yandex", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yandex"
                m_SearchBot_NameVersion = "yandex"
                m_SearchBot_Help_URL = "http://www.yandex.com"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yandex.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' "!" and "-" are literal outside a character class, so the pattern is just the plain
            ' text "yahoo!-adcrawler". The Yahoo branches set no default help address, so it stays
            ' empty unless the agent carries one.
            If Regex.IsMatch(m_RawData_Decoded, "yahoo!-adcrawler", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo!-AdCrawler"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Needs "yahoo! slurp" with its space. The text "yahoo! de slurp" does not contain it,
            ' so the DE crawler falls through to its own branch below.
            If Regex.IsMatch(m_RawData_Decoded, "yahoo! slurp", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo! Slurp"
                m_SearchBot_Version = "1.0"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Reached for agents holding "yahoo! de slurp". No default version is set, so the
            ' version stays empty without a digit-any-digit group.
            If Regex.IsMatch(m_RawData_Decoded, "yahoo! de slurp", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo! DE Slurp"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The Y!J patterns are matched as literal text, "!" and "-" included. With no defaults
            ' set, the name-version is fixed, but the version and help address depend entirely on
            ' the agent.
            If Regex.IsMatch(m_RawData_Decoded, "y!j-srd", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Y!J-SRD"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Same shape as the Y!J-SRD branch above, for the literal text "y!j-bsc", counted
            ' under the Yahoo key.
            If Regex.IsMatch(m_RawData_Decoded, "y!j-bsc", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Y!J-BSC"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Same shape again, for the literal text "y!j-mbs", counted under the Yahoo key.
            If Regex.IsMatch(m_RawData_Decoded, "y!j-mbs", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Y!J-MBS"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            If Regex.IsMatch(m_RawData_Decoded, "yahoo! slurp china", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo! Slurp China"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Matches the literal "yahoo! searchmonkey", space included, and counts under the
            ' Yahoo key.
            If Regex.IsMatch(m_RawData_Decoded, "yahoo! searchmonkey", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo! SearchMonkey"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' The hyphen in "yahoo-blogs" is literal here, so the agent must contain exactly that
            ' text, in any case.
            If Regex.IsMatch(m_RawData_Decoded, "yahoo-blogs", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "Yahoo-Blogs"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Matches "yahoofeedseeker" written as one word, without separators.
            If Regex.IsMatch(m_RawData_Decoded, "yahoofeedseeker", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yahoo"
                m_SearchBot_NameVersion = "YahooFeedSeeker"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yahoo.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' Uses the same Name and NameVersion pair as the seeded FAST record in
            ' SearchBotRecord.xml. The visit count goes to the catch-all key.
            If Regex.IsMatch(m_RawData_Decoded, "verizon superpages", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "FAST"
                m_SearchBot_NameVersion = "Verizon Superpages"
                m_SearchBot_Version = "6.0"
                m_SearchBot_Help_URL = "http://superpages.com"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("other.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            If Regex.IsMatch(m_RawData_Decoded, "yandex", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yandex"
                m_SearchBot_NameVersion = "Yandex"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://www.yandex.com/"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yandex.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            If Regex.IsMatch(m_RawData_Decoded, "yandex media", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Yandex"
                m_SearchBot_NameVersion = "Yandex"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                m_SearchBot_Help_URL = "http://www.yandex.com/"
                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("yandex.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If


            ' Counted under its own key, the last of the 17 seeded counters, and recorded with the
            ' name "Shopwiki Store".
            If Regex.IsMatch(m_RawData_Decoded, "shopwiki", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                m_SearchBot_Name = "Shopwiki Store"
                m_SearchBot_NameVersion = "ShopWiki"
                m_SearchBot_Version = "1.0"
                m_SearchBot_Help_URL = "http://www.shopwiki.com/wiki/Help"

                Dim myregex As New Regex("([0-9].[0-9])", RegexOptions.IgnoreCase)
                Dim mycollection As MatchCollection = myregex.Matches(m_RawData_Decoded)
                If (mycollection.Count = 2) Then
                    m_SearchBot_Version = mycollection.Item(1).Value
                ElseIf (mycollection.Count > 0) Then
                    m_SearchBot_Version = mycollection.Item(0).Value
                End If

                Dim myMatch As Match = Nothing
                Dim myurlregex As New Regex("http://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?", RegexOptions.IgnoreCase)
                myMatch = myurlregex.Match(m_RawData_Decoded)
                If (Not myMatch.Value = "") Then
                    m_SearchBot_Help_URL = (myMatch.Value.ToLower())
                End If
                m_SearchBot_Help_URL = m_SearchBot_Help_URL.Replace(")", "")

                isCrawler_Found = True
                SaveResults = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Update Crawler_Count
                Dim myUpdateCrawlerCount As New HKB_Capture_Crawler_Update_Crawler_Count_Proc
                myUpdateCrawlerCount.update_Crawler_Count("shopwiki.com")

                'Update Searchbot Journal
                Dim myJournalAdd As New HKB_Capture_Crawler_Add_Journal_Element_Proc
                myJournalAdd.add_SearchBotJournel_Element(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                'Update Searchbot Record
                Dim myUpdate_Searchbot_Record As New HKB_Capture_Crawler_Update_SearchBotRecord_Proc
                myUpdate_Searchbot_Record.update_SearchBotRecord_XML(m_SearchBot_Name, m_SearchBot_NameVersion, m_SearchBot_Version, m_SearchBot_Help_URL, m_SiteCurrentPage, m_RawData_Decoded, m_Source_IPAddress)

                Return SaveResults
            End If

            ' First blocking branch. It matches "java/" anywhere, as in a Java runtime agent of
            ' the form "Java/1.6.0_13". Unlike the crawler branches, it records the agent, adds a
            ' Rampart journal entry and answers with a 500 instead of counting a visit, and
            ' SaveResults stays False.
            If Regex.IsMatch(m_RawData_Decoded, "java/", RegexOptions.IgnoreCase) Then
                'Add to journel
                'Add to searchbotrecord
                RampartBI = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Add record to the Rampart Journal
                Dim myRampartJournalData As New HKB_Capture_Crawler_Update_Rampart_Journal_Proc
                ' "NA" fills the agent-name and country positions. The first argument is the
                ' decoded agent, whereas the blacklist path passes the lowercased, undecoded
                ' agent.
                myRampartJournalData.update_RampartJournal(m_RawData_Decoded, "NA", m_Source_IPAddress, "NA", "Educational, Malicious, Vulnerability Exploit, Email Harvester", "Intentions are unknown about Java Based Bots")

                'Block the Request with 500 Internal Server Error
                myContext.Response.Status = "500 Internal Server Error"
                myContext.Response.Write(myContext.Response.Status)
                ' Response.End ends the request by throwing ThreadAbortException (on Mono the
                ' Flush after it throws instead). The body the client gets is the status text
                ' written just above, so a blocked Java-based agent receives "500 Internal Server
                ' Error" as both status and content.
                myContext.Response.End()
                myContext.Response.Flush()

                Return SaveResults
            End If

            ' A missing header became "" above, so agents of length 0 or 1 both land here. "java/"
            ' is tested first, and every crawler pattern needs more than one character, so none of
            ' the branches above can match such an agent.
            If (m_RawData_Decoded.Length <= 1) Then
                'Add to journel
                'Add to searchbotrecord
                RampartBI = True

                'Add record into the journal file
                Dim myAddCrawlerData As New HKB_Capture_Crawler_Update_CrawlerAgent_Proc
                myAddCrawlerData.update_CrawlerAgent_Record(m_RawData_Decoded, m_Source_IPAddress)

                'Add record to the Rampart Journal
                Dim myRampartJournalData As New HKB_Capture_Crawler_Update_Rampart_Journal_Proc
                myRampartJournalData.update_RampartJournal(m_RawData_Decoded, "NA", m_Source_IPAddress, "NA", "Malicious, Vulnerability Exploit, Email Harvester", "Blank agent name")

                'Block the Request with 500 Internal Server Error
                myContext.Response.Status = "500 Internal Server Error"
                myContext.Response.Write(myContext.Response.Status)
                ' As in the Java branch, the lines after Response.End do not complete. The Catch
                ' below leaves this out of the error log because RampartBI is True.
                myContext.Response.End()
                myContext.Response.Flush()

                Return SaveResults
            End If


            Dim myRampartBL As Boolean = False
            ' Argument order matters: the lowercased, undecoded agent goes in as the raw data for
            ' the journal, and the decoded agent is what gets compared with the list. When the
            ' list file cannot be read, the check returns False and the request goes on normally.
            myRampartBL = check_Crawler_BlackList_Rampart(m_RawData_Encoded, m_RawData_Decoded, m_Source_IPAddress)
            If (myRampartBL = True) Then
                RampartBI = True

                'Block the Request with 500 Internal Server Error
                myContext.Response.Status = "500 Internal Server Error"
                myContext.Response.Write(myContext.Response.Status)
                ' Unlike the two branches above, this one makes no journal call, because
                ' check_Crawler_BlackList_Rampart has already called update_RampartJournal with
                ' the matched record's values before returning True.
                myContext.Response.End()
                myContext.Response.Flush()
                Return SaveResults
            End If

        Catch ex As Exception
            ' When the abort from Response.End is caught here, the runtime raises it again at the
            ' end of this Catch, so the request still ends. Errors from a crawler branch are
            ' logged here too, after SaveResults has already been set True.
            If (RampartBI = False) Then
                'Record the Error
                record_CaptureCrawlerClass_Error(ex.Message.ToString(), ex.StackTrace.ToString())
            End If
        End Try
        ' Every recognised crawler branch returns True from inside the Try. This line is reached
        ' when no pattern matched and no block applied, when an exception other than the abort was
        ' caught, or after a block where Response.End does not abort (Mono): a blocked agent
        ' yields True, so nothing more is recorded for it, and an ordinary browser visit False.
        Return SaveResults OrElse RampartBI
    End Function

    ''' <summary>
    ''' Receives each element in a file being read that the target class has no member for. The body
    ''' is empty, so such elements are ignored and deserialization carries on.
    ''' </summary>
    Protected Sub serializer_UnknownNode(sender As Object, e As XmlNodeEventArgs)
        '****************************************************************************
        'System is detecting unknown nodes or new nodes in the XML
        '****************************************************************************
    End Sub

    ''' <summary>
    ''' Does the same for unknown attributes; the attribute is read into a local and then dropped.
    ''' </summary>
    Protected Sub serializer_UnknownAttribute(sender As Object, e As XmlAttributeEventArgs)
        '****************************************************************************
        'System is detecting unknown attributes or new attributes in the XML
        '****************************************************************************

        Dim attr As Xml.XmlAttribute = e.Attr
    End Sub


    ''' <summary>
    ''' Appends one entry per error to a text file under cyneVik/HKB/logs. The path and timestamps
    ''' are computed before the Try, so a failure there, such as no current request, escapes from
    ''' the Catch block that called this method to that method's caller. Inside the Try, any
    ''' failure, including a missing logs folder, is swallowed and the error is lost.
    ''' </summary>
    Private Sub record_CaptureCrawlerClass_Error(ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        '************************************************************************************************************
        'Add a record into the User Error Record File
        '_CaptureCrawlerClass_Errors.txt
        '************************************************************************************************************
        Dim fileName As String = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureCrawlerClass_Errors.txt")
        ' The same text-to-Date conversion as in the seed writers: myDate holds the current day at
        ' midnight, and myTime holds the current time on the default date of year 1.
        Dim myDate As Date = DateTime.Now.ToString("yyyy-MM-dd")
        Dim myTime As Date = DateTime.Now.ToString("HH:mm:ss")

        Dim FSO As StreamWriter
        Try
            ' Passing True opens the file for appending and creates it if it is absent, but does
            ' not create its folder. The text is written as UTF-8.
            FSO = New StreamWriter(fileName, True)
            ' Joining a Date with "&" uses VB's Date-to-String conversion, which writes a midnight
            ' value as a short date and a year-1 value as a long time. So each line reads the
            ' date, " - ", the time, ": ", the message, then a new line and the stack trace in
            ' square brackets, in the server culture's formats.
            FSO.WriteLine(myDate & " - " & myTime & ": " & m_ErrorMessage & vbNewLine & "[" & m_StackTrace & "]")
            FSO.Flush()
            FSO.Close()
            FSO = Nothing
        Catch ex As Exception
            'The error log cannot be written; nothing more can be done here
        End Try
    End Sub

End Class
End Namespace
