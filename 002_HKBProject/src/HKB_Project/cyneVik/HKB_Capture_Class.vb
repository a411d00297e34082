Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web
Imports System.Text.RegularExpressions

Namespace HKB_Project.cyneVik
''' <summary>
''' Every path goes through HttpContext.Current.Server.MapPath, so these members work only while an
''' ASP.NET request is being handled. The data files live in ~/App_Data/HKB. Errors caught in this
''' class are appended to LandingJournel.xml in that same folder.
''' </summary>
Public Class HKB_Capture_Class


    ''' <summary>
    ''' At class level Dim declares a Private field, so this array has the same access as the three
    ''' below it. All four belong to the instance and start as Nothing in each new
    ''' HKB_Capture_Class.
    ''' </summary>
    Dim MySearchEngine() As SearchCountDataSearchEngine
    Private MyLandingRecord() As LandingRecordDataLandingRecord
    Private MyLandingJournel() As LandingJournelDataLandingJournel
    Private MyLandingKeywordPage() As Landing_Keyword_DataLanding_Record

    ''' <summary>
    ''' Returns False when the data folder's creation time rounds to zero whole days before the
    ''' start of today, and True otherwise. If an exception is caught, the error is logged and the
    ''' function ends without a Return, which yields False.
    ''' </summary>
    Public Function TestForValidStructure() As Boolean
        ' The path lookup, the date parse and the subtraction all sit inside this Try. An
        ' exception from any of them is logged below, and the function then yields False instead
        ' of throwing.
        Try
            Dim my_Folder As String
            Dim m_FileInfo As FileInfo
            Dim m_CreationTime As Date
            Dim m_Now As Date
            Dim m_Timespan As TimeSpan
            Dim m_datedying As Integer
            Dim m_x As Integer = 0
            Dim m_KillFlag As Boolean = False

            ' This data folder is not one of the folders that does_Folders_Exist creates.
            my_Folder = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/data")
            ' Building a FileInfo does not read the file's times from disk; CreationTime is
            ' fetched when it is first read. When nothing exists at the path, it reports the
            ' earliest Windows file time in local time instead of throwing. That makes the span
            ' hundreds of thousands of days, and the result is True.
            m_FileInfo = New FileInfo(my_Folder)
            m_CreationTime = m_FileInfo.CreationTime
            m_FileInfo = Nothing

            ' m_Now is today's date at midnight, not the current time.
            m_Now = CDate(Date.Now.ToString("yyyy-MM-dd"))
            ' CreationTime is a local time, and so is m_Now, so no zone shift enters the
            ' subtraction. Only the whole-day rounding below decides the result.
            m_Timespan = m_Now.Subtract(m_CreationTime)
            ' Assigning the Double to an Integer rounds to the nearest whole number, with ties
            ' going to even. Created yesterday at 18:00 gives 0.25 days, which rounds to 0 and
            ' returns False. Created yesterday at 06:00 gives 0.75 days, which rounds to 1 and
            ' returns True. A creation time later today gives a negative span.
            m_datedying = m_Timespan.TotalDays


            ' Because of the rounding, the zero band runs from half a day before midnight to half
            ' a day after it. Created today at 08:00 gives -0.33 days, which rounds to 0 and
            ' returns False. Created today at 12:00 gives -0.5, which rounds to the even 0 and
            ' also returns False.
            If m_datedying = 0 Then
                Return False
            Else
                ' Every nonzero rounded value lands here, negative ones included. Created today at
                ' 14:00 gives -0.58 days, which rounds to -1 and returns True, as does 20:00 at
                ' -0.83.
                Return True
            End If

        Catch ex As Exception
            ' The log file sits in cyneVik/HKB/logs, which does_Folders_Exist creates. If that
            ' folder is missing, the logger fails quietly and the entry is lost. With no current
            ' HttpContext the MapPath call here throws again, and that exception does leave the
            ' function.
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Only missing files are created, and an existing file is never rewritten here. Each new file
    ''' starts with one seed record.
    ''' </summary>
    Public Sub Check_For_FilesAndFolders()
        ' One flag serves all seven checks. Each check overwrites it before its own test, so no
        ' earlier result carries over.
        Dim m_Exists As Boolean = False

        ' The four Landing files are checked first, and each missing one is followed by a folder
        ' pass. Their does_ checks have no Try, so an exception from one of them ends this Sub and
        ' skips every later check. The Make subs log their own failures and let the checks
        ' continue.
        m_Exists = does_LandingCount_XML_Exist()
        If m_Exists = False Then

            ' does_Folders_Exist runs once for each missing Landing file, so up to four times in
            ' one call. After the first pass every folder is already there, and each later pass
            ' only reads Exists.
            does_Folders_Exist()
            ' Only existence is tested. A file left empty or half written by an earlier failed
            ' Make call counts as present and is not rewritten on later calls.
            Make_LandingCount_XMLFile()

        End If


        m_Exists = does_LandingRecord_XML_Exist()
        If m_Exists = False Then

            does_Folders_Exist()
            Make_LandingRecord_XMLFile()

        End If

        ' LandingKeyword.xml is checked on its own. It can be reseeded while LandingRecord.xml
        ' keeps its accumulated records, or the reverse, and nothing here keeps the two files in
        ' step.
        m_Exists = does_LandingKeyword_XML_Exist()
        If m_Exists = False Then

            does_Folders_Exist()
            Make_LandingKeyword_XMLFile()

        End If

        m_Exists = does_LandingJournel_XML_Exist()
        If m_Exists = False Then

            does_Folders_Exist()
            Make_LandingJournel_XMLFile()

        End If

        ' No folder check is made before the last three files. They live in App_Data/HKB, which at
        ' this point either already held the four files above or was just created by
        ' does_Folders_Exist.
        m_Exists = does_BounceRate_XML_Exist()
        If m_Exists = False Then

            Make_BounceRate_XMLFile()

        End If

        m_Exists = does_PayPerClick_XML_Exist()
        If m_Exists = False Then

            ' make_PayPerClick_XML_File catches and logs its own failures, so a write error here
            ' still lets the BackLink check run.
            make_PayPerClick_XML_File()

        End If

        m_Exists = does_BackLink_XML_Exist()
        If m_Exists = False Then

            make_BackLink_XMLFile()

        End If
    End Sub
    ''' <summary>
    ''' Creates App_Data/HKB for the XML files, plus cyneVik/HKB with its logs and images
    ''' subfolders. Directory.CreateDirectory also creates any missing parent folders and does
    ''' nothing for a folder that exists. The Exists checks only avoid making the call.
    ''' </summary>
    Private Function does_Folders_Exist() As Boolean
        ' m_Exists is never changed below, so every path through this function that returns gives
        ' False. Check_For_FilesAndFolders discards the value.
        Dim m_Exists As Boolean = False
        Dim m_Dir As String
        Dim m_di As System.IO.DirectoryInfo

        m_Dir = Nothing
        m_Dir = HttpContext.Current.Server.MapPath("~/App_Data")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        ' Not binds looser than =, so this reads Not (Exists = True). Exists is False when a file,
        ' not a folder, has this name. CreateDirectory then throws an IOException, and with no Try
        ' in this function it reaches the caller of Check_For_FilesAndFolders.
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            ' Only the side effect of creating the folder is needed. The DirectoryInfo it returns
            ' is dropped at once.
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        ' All seven XML files that Check_For_FilesAndFolders seeds are written into this folder,
        ' and every does_ check looks for them here.
        m_Dir = HttpContext.Current.Server.MapPath("~/App_Data/HKB")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        m_Dir = HttpContext.Current.Server.MapPath("~/cyneVik")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        m_Dir = HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        ' Every Catch in this class writes HKB_CaptureClass_Errors.txt into this folder. Until the
        ' folder exists, those writes fail inside the logger and the entries are silently dropped.
        m_Dir = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        ' images is the last folder made here, so an exception on any earlier folder leaves it
        ' uncreated.
        m_Dir = HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
        m_di = New System.IO.DirectoryInfo(m_Dir)
        If Not m_di.Exists = True Then
            Dim m_DirectoryInfo As DirectoryInfo
            m_DirectoryInfo = Directory.CreateDirectory(m_Dir)
            m_DirectoryInfo = Nothing
        End If

        m_di = Nothing

        Return m_Exists
    End Function
    ''' <summary>
    ''' On an exception this logs the error and ends without a Return, which yields False.
    ''' Check_For_FilesAndFolders then writes a new BounceRate.xml over any file that is already
    ''' there.
    ''' </summary>
    Private Function does_BounceRate_XML_Exist() As Boolean
        Try
            Dim m_Exists As Boolean = False
            Dim m_XmlFilePath As String
            Dim m_FileInfo As FileInfo


            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")
            m_FileInfo = New FileInfo(m_XmlFilePath)


            ' FileInfo.Exists is also False when a folder has this name or when the existence
            ' check itself fails, not only when no file is there.
            If m_FileInfo.Exists = True Then
                m_Exists = True
            Else
                m_Exists = False
            End If
            m_FileInfo = Nothing

            Return m_Exists

        Catch ex As Exception
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Function
    ''' <summary>
    ''' This check has no Try, unlike does_BounceRate_XML_Exist. An exception here reaches the
    ''' caller of Check_For_FilesAndFolders, as it does in the other does_ checks below.
    ''' </summary>
    Private Function does_PayPerClick_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        ' An invalid path throws straight out of this function, and with it out of
        ' Check_For_FilesAndFolders before the BackLink check.
        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    Private Function does_BackLink_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        ' On a case-insensitive file system, a file named backlink.xml in any letter case
        ' satisfies this check.
        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    ''' <summary>
    ''' Only presence is tested, not contents, so a zero-length or malformed LandingCount.xml still
    ''' returns True.
    ''' </summary>
    Private Function does_LandingCount_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    ''' <summary>
    ''' LandingRecord.xml is checked second. A True here skips both the folder pass and
    ''' Make_LandingRecord_XMLFile for this file.
    ''' </summary>
    Private Function does_LandingRecord_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    Private Function does_LandingKeyword_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        ' This path and the one in Make_LandingKeyword_XMLFile must name the same file. If they
        ' differ, this check never finds the file, and every call of Check_For_FilesAndFolders
        ' rewrites the seed.
        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    Private Function does_LandingJournel_XML_Exist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_XmlFilePath As String
        Dim m_FileInfo As FileInfo


        ' The file name here and in Make_LandingJournel_XMLFile must stay identical, for the same
        ' reason as the LandingKeyword pair.
        m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        m_FileInfo = New FileInfo(m_XmlFilePath)


        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing

        Return m_Exists

    End Function
    '**********************************************************************************************

    Private Sub make_PayPerClick_XML_File()
        ' Writes PayPerClick.xml with a single Google record. The values are written as they
        ' stand.
        Dim m_SWriter As StreamWriter = Nothing
        ' The whole build and write are inside this Try. A failure is logged and the Sub returns
        ' normally, so the caller gets no signal that PayPerClick.xml was not written.
        Try

            Dim m_FilePath As String
            m_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/PayPerClick.xml")

            Dim m_Serializer As XmlSerializer

            Dim m_PayPerClick As New HKB_PayPerClick
            ' Every file this class seeds carries the Version text "2.0.0".
            m_PayPerClick.Version = "2.0.0"
            ' yyyy-MM-dd text sorts in date order as a plain string.
            m_PayPerClick.CreationDate = Date.Now.ToString("yyyy-MM-dd")

            ' CreationDate, DateLanded and TimeLanded each read Date.Now separately. A call that
            ' straddles midnight can store one day's date next to a 00:00 time from the next day,
            ' or a CreationDate a day before DateLanded.
            Dim m_PayPerClickRecord As New HKB_PayPerClickPayPerClick_Record
            m_PayPerClickRecord.SearchEngine = "Google"
            m_PayPerClickRecord.Campaign = "CM6YqofRqaUCFdhi2godKCpmZQ"
            m_PayPerClickRecord.URL_Referrer = "http://www.google.com"
            m_PayPerClickRecord.LandingPage = "http://www.domain.com"
            m_PayPerClickRecord.DateLanded = Date.Now.ToString("yyyy-MM-dd")
            ' In a custom format, ':' is the current culture's time separator, so the stored time
            ' text follows the server culture.
            m_PayPerClickRecord.TimeLanded = Date.Now.ToString("HH:mm:ss")
            m_PayPerClickRecord.IPAddress = "0.0.0.0"

            ' The file starts with exactly one record.
            Dim m_Record() As HKB_PayPerClickPayPerClick_Record = {m_PayPerClickRecord}
            m_PayPerClick.PayPerClick_Record = m_Record

            m_Serializer = Nothing
            ' An XmlSerializer built from a Type alone reuses its generated serializer for that
            ' type, so constructing one on each call does not regenerate it every time.
            m_Serializer = New XmlSerializer(GetType(HKB_PayPerClick))

            Dim m_Deserializer As XmlSerializer
            m_Deserializer = Nothing
            m_Deserializer = New XmlSerializer(GetType(HKB_PayPerClick))

            ' A StreamWriter given only a path creates the file, or truncates it if it already
            ' exists.
            m_SWriter = New StreamWriter(m_FilePath)
            ' Serialize writes an XML declaration with the writer's encoding, UTF-8 for a
            ' StreamWriter opened from a path, then the root and its single record.
            m_Serializer.Serialize(m_SWriter, m_PayPerClick)
            ' Close flushes and releases the file. The Dispose after it finds nothing left to
            ' release.
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing


        Catch ex As Exception
            ' Closing here as well releases the file handle when Serialize fails partway, so a
            ' later attempt can open the file. Whatever was written before the failure remains on
            ' disk.
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            ' The writer is released before logging, so a slow or failing log write cannot keep
            ' PayPerClick.xml open.
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try



    End Sub
    ''' <summary>
    ''' Writes BackLink.xml with one record, built the same way as PayPerClick.xml.
    ''' </summary>
    Private Sub make_BackLink_XMLFile()
        ' Declared before the Try so that the Catch can still reach and close a writer opened
        ' before the failure.
        Dim m_SWriter As StreamWriter = Nothing
        Try

            Dim m_FilePath As String
            m_FilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BackLink.xml")

            Dim m_Serializer As XmlSerializer

            Dim m_BackLink As New HKB_BackLink
            m_BackLink.Version = "2.0.0"
            m_BackLink.CreationDate = Date.Now.ToString("yyyy-MM-dd")

            Dim m_BackLinkRecord As New HKB_BackLinkBackLink_Record
            ' BackLink_Website holds a bare host name, while URL_Referrer and LandingPage hold
            ' full URLs with a scheme.
            m_BackLinkRecord.BackLink_Website = "backlink.com"
            m_BackLinkRecord.Campaign = "website forum"
            m_BackLinkRecord.URL_Referrer = "http://www.backlink.com"
            m_BackLinkRecord.LandingPage = "http://www.domain.com"
            m_BackLinkRecord.DateLanded = Date.Now.ToString("yyyy-MM-dd")
            m_BackLinkRecord.TimeLanded = Date.Now.ToString("HH:mm:ss")
            m_BackLinkRecord.IPAddress = "0.0.0.0"

            Dim m_Record() As HKB_BackLinkBackLink_Record = {m_BackLinkRecord}
            m_BackLink.BackLink_Record = m_Record

            m_Serializer = Nothing
            m_Serializer = New XmlSerializer(GetType(HKB_BackLink))

            Dim m_Deserializer As XmlSerializer
            m_Deserializer = Nothing
            m_Deserializer = New XmlSerializer(GetType(HKB_BackLink))

            ' If the StreamWriter constructor itself throws, for example because a folder of that
            ' name exists, m_SWriter stays Nothing. The Catch then skips the three Close steps and
            ' only logs.
            m_SWriter = New StreamWriter(m_FilePath)
            m_Serializer.Serialize(m_SWriter, m_BackLink)
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing


        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Writes BounceRate.xml with one record for "/", where every counter starts at 0.
    ''' </summary>
    Private Sub Make_BounceRate_XMLFile()
        Dim m_SWriter As StreamWriter = Nothing
        Try

            Dim m_XmlFilePath As String
            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/BounceRate.xml")

            Dim m_Serializer As XmlSerializer

            ' This root gets both Version and CreationDate, as do the PayPerClick, BackLink and
            ' LandingKeyword roots. The LandingCount, LandingJournel and LandingRecord roots get
            ' only Version.
            Dim m_BounceRateData As New BounceRateData
            m_BounceRateData.Version = "2.0.0"
            m_BounceRateData.CreationDate = Date.Now.ToString("yyyy-MM-dd")

            Dim m_BrDr As New BounceRateDataBounceRateRecord
            m_BrDr.LandingPage = "/"
            m_BrDr.LandingCount = 0
            m_BrDr.BounceCount = 0
            m_BrDr.PageViews = 0


            Dim m_Record() As BounceRateDataBounceRateRecord = {m_BrDr}
            m_BounceRateData.BounceRateRecord = m_Record

            m_Serializer = Nothing
            m_Serializer = New XmlSerializer(GetType(BounceRateData))

            Dim m_Deserializer As XmlSerializer
            m_Deserializer = Nothing
            m_Deserializer = New XmlSerializer(GetType(BounceRateData))

            ' The serializer already exists when the file is opened. A failure while constructing
            ' it therefore leaves any existing BounceRate.xml untouched.
            m_SWriter = New StreamWriter(m_XmlFilePath)
            m_Serializer.Serialize(m_SWriter, m_BounceRateData)
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing

        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try



    End Sub

    ''' <summary>
    ''' Writes LandingCount.xml, which holds one counter per engine name.
    ''' </summary>
    Private Sub Make_LandingCount_XMLFile()
        Dim m_SWriter As StreamWriter = Nothing
        Try
            Dim m_XmlFilePath As String

            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingCount.xml")

            Dim m_SearchCountData As New SearchCountData
            ' The root holds only Version and the engine array.
            m_SearchCountData.Version = "2.0.0"

            ' Seventeen engines are listed, alphabetically but for exalead.com. alexa.com is the only one seeded
            ' with a count of 1, and the rest start at 0.
            Dim m_sc1 As New SearchCountDataSearchEngine
            m_sc1.Name = "alexa.com"
            m_sc1.Count = 1

            Dim m_sc2 As New SearchCountDataSearchEngine
            m_sc2.Name = "aol.com"
            m_sc2.Count = 0


            ' The variable numbers jump from m_sc2 to m_sc9. Only the array literal below decides
            ' which records are written and in what order.
            Dim m_sc9 As New SearchCountDataSearchEngine
            m_sc9.Name = "ask.com"
            m_sc9.Count = 0

            Dim m_sc10 As New SearchCountDataSearchEngine
            m_sc10.Name = "baidu.com"
            m_sc10.Count = 0

            Dim m_sc11 As New SearchCountDataSearchEngine
            m_sc11.Name = "bing.com"
            m_sc11.Count = 0

            Dim m_sc12 As New SearchCountDataSearchEngine
            m_sc12.Name = "cuil.com"
            m_sc12.Count = 0

            Dim m_sc13 As New SearchCountDataSearchEngine
            m_sc13.Name = "doubleclick.com"
            m_sc13.Count = 0

            Dim m_sc14 As New SearchCountDataSearchEngine
            m_sc14.Name = "excite.com"
            m_sc14.Count = 0

            Dim m_sc15 As New SearchCountDataSearchEngine
            m_sc15.Name = "google.com"
            m_sc15.Count = 0

            Dim m_sc16 As New SearchCountDataSearchEngine
            m_sc16.Name = "other.com"
            m_sc16.Count = 0

            Dim m_sc17 As New SearchCountDataSearchEngine
            m_sc17.Name = "sogou.com"
            m_sc17.Count = 0

            Dim m_sc18 As New SearchCountDataSearchEngine
            m_sc18.Name = "superpages.com"
            m_sc18.Count = 0

            Dim m_sc19 As New SearchCountDataSearchEngine
            m_sc19.Name = "voila.fr"
            m_sc19.Count = 0

            Dim m_sc20 As New SearchCountDataSearchEngine
            m_sc20.Name = "yahoo.com"
            m_sc20.Count = 0

            Dim m_sc21 As New SearchCountDataSearchEngine
            m_sc21.Name = "yandex.com"
            m_sc21.Count = 0

            Dim m_sc22 As New SearchCountDataSearchEngine
            m_sc22.Name = "yellowpages.com"
            m_sc22.Count = 0
            ' exalead.com is declared last and placed last in the array, which is why the list is
            ' alphabetical except at its end.
            Dim m_sc23 As New SearchCountDataSearchEngine
            m_sc23.Name = "exalead.com"
            m_sc23.Count = 0

            ' The order of this array is the element order in the written file.
            Dim m_Record() As SearchCountDataSearchEngine = {m_sc1, m_sc2, m_sc9, m_sc10, m_sc11, m_sc12, m_sc13, m_sc14, m_sc15, m_sc16, m_sc17, m_sc18, m_sc19, m_sc20, m_sc21, m_sc22, m_sc23}
            m_SearchCountData.SearchEngine = m_Record

            Dim m_Serializer As XmlSerializer
            m_Serializer = Nothing
            ' As in the BounceRate writer, the serializer is built before the file is opened.
            m_Serializer = New XmlSerializer(GetType(SearchCountData))

            ' Opening the path truncates any existing LandingCount.xml and discards its counts.
            ' Check_For_FilesAndFolders calls this Sub only when the file is missing.
            m_SWriter = New StreamWriter(m_XmlFilePath)
            m_Serializer.Serialize(m_SWriter, m_SearchCountData)
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing


        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try



    End Sub
    '***********************************************************************************************


    Private Sub Make_LandingJournel_XMLFile()
        Dim m_SWriter As StreamWriter = Nothing
        Try

            Dim m_XmlFilePath As String
            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")

            Dim m_Serializer As XmlSerializer

            Dim m_LandingJournelData As New LandingJournelData
            ' Only Version is set on the root, and the journal entry below is its only child.
            m_LandingJournelData.Version = "2.0.0"

            ' The journal seed starts at Count 0 and Index 0, while the LandingRecord seed starts
            ' at 1 and 1.
            Dim m_LandingJournelElement As New LandingJournelDataLandingJournel
            m_LandingJournelElement.LandingPage = "/"
            m_LandingJournelElement.SearchEngine = "google.com"
            m_LandingJournelElement.Keyword_String = "starter seed string"
            m_LandingJournelElement.Raw_Data = "http://cynevik.net"
            ' Date and Time are separate yyyy-MM-dd and HH:mm:ss strings from two Date.Now reads,
            ' the same pairing LandingRecord.xml uses.
            m_LandingJournelElement.Date = Date.Now.ToString("yyyy-MM-dd")
            m_LandingJournelElement.Time = Date.Now.ToString("HH:mm:ss")
            m_LandingJournelElement.Count = 0
            m_LandingJournelElement.Index = 0
            m_LandingJournelElement.Source_IPAddress = "0.0.0.0"

            ' The one-element array literal gives the journal exactly one seed entry.
            Dim m_LandingJournelRecord() As LandingJournelDataLandingJournel = {m_LandingJournelElement}
            m_LandingJournelData.LandingJournel = m_LandingJournelRecord

            m_Serializer = Nothing
            m_Serializer = New XmlSerializer(GetType(LandingJournelData))

            ' The serializer is ready before the file is opened, so only a failure during
            ' Serialize can leave a partly written journal.
            m_SWriter = New StreamWriter(m_XmlFilePath)
            m_Serializer.Serialize(m_SWriter, m_LandingJournelData)
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing

        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Writes a two-level file in which each Landing_Record holds its own Keyword_Record array. The
    ''' seed holds one landing page "/" with one keyword at Count 1.
    ''' </summary>
    Private Sub Make_LandingKeyword_XMLFile()
        Dim m_SWriter As StreamWriter = Nothing
        Try

            Dim m_XmlFilePath As String
            Dim m_LandingKeywordRecord As Landing_Keyword_DataLanding_RecordKeyword_Record
            Dim m_LandingRecord As Landing_Keyword_DataLanding_Record
            Dim m_LandingKeywordData As Landing_Keyword_Data
            Dim m_Serializer As XmlSerializer
            Dim m_KeywordRecord() As Landing_Keyword_DataLanding_RecordKeyword_Record
            Dim m_LandingRecordArray() As Landing_Keyword_DataLanding_Record


            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")

            m_LandingKeywordData = New Landing_Keyword_Data
            ' Version and FileVersion are both "2.0.0". This is the only root in the class that is
            ' given a FileVersion.
            m_LandingKeywordData.Version = "2.0.0"
            m_LandingKeywordData.CreationDate = Date.Now.ToString("yyyy-MM-dd")
            m_LandingKeywordData.FileVersion = "2.0.0"

            m_LandingRecord = New Landing_Keyword_DataLanding_Record
            m_LandingRecord.LandingPage = "/"
            m_LandingRecord.SearchEngine = "google.com"
            ' FirstLanding stores only the date, in yyyy-MM-dd form, with no time.
            m_LandingRecord.FirstLanding = Date.Now.ToString("yyyy-MM-dd")
            m_LandingRecord.RawData = "http://www.google.com"

            m_LandingKeywordRecord = New Landing_Keyword_DataLanding_RecordKeyword_Record
            ' The keyword entry repeats its landing record's engine name and raw data, and adds
            ' Count 1 and DateLanded.
            m_LandingKeywordRecord.Count = 1
            m_LandingKeywordRecord.Keyword = "starter seed"
            m_LandingKeywordRecord.SearchEngine = "google.com"
            m_LandingKeywordRecord.RawData = "http://www.google.com"
            m_LandingKeywordRecord.DateLanded = Date.Now.ToString("yyyy-MM-dd")

            ' The keyword array is attached to its landing record before that record goes into the
            ' top-level array.
            m_KeywordRecord = {m_LandingKeywordRecord}
            m_LandingRecord.Keyword_Record = m_KeywordRecord

            m_LandingRecordArray = {m_LandingRecord}
            ' The top-level array also holds one element, so the seed file has one landing page
            ' with one keyword.
            m_LandingKeywordData.Landing_Record = m_LandingRecordArray


            ' Unlike the BounceRate and LandingCount writers, this one opens the file before it
            ' builds the serializer. A failure in the XmlSerializer constructor therefore leaves
            ' LandingKeyword.xml created and empty.
            m_SWriter = New StreamWriter(m_XmlFilePath)
            m_Serializer = New XmlSerializer(GetType(Landing_Keyword_Data))
            m_Serializer.Serialize(m_SWriter, m_LandingKeywordData)
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing


        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes LandingRecord.xml with one seed record for "/" at Count 1 and Index 1.
    ''' </summary>
    Private Sub Make_LandingRecord_XMLFile()
        Dim m_SWriter As StreamWriter = Nothing
        Try
            Dim m_XmlFilePath As String

            m_XmlFilePath = HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingRecord.xml")

            Dim m_LandingRecordData As New LandingRecordData
            ' Only Version is set on the root.
            m_LandingRecordData.Version = "2.0.0"

            Dim m_lr As New LandingRecordDataLandingRecord
            m_lr.LandingPage = "/"
            m_lr.SearchEngine = "google.com"
            ' The square brackets are part of the stored seed text.
            m_lr.Keyword_String = "[starter string]"
            m_lr.Date = Date.Now.ToString("yyyy-MM-dd")
            m_lr.Time = Date.Now.ToString("HH:mm:ss")
            m_lr.Count = 1
            m_lr.Index = 1

            Dim m_Record() As LandingRecordDataLandingRecord = {m_lr}
            m_LandingRecordData.LandingRecord = m_Record

            ' The file is opened before the serializer is constructed. A constructor failure
            ' leaves an empty LandingRecord.xml behind, which the existence check then treats as
            ' present.
            m_SWriter = New StreamWriter(m_XmlFilePath)
            Dim m_Serializer As XmlSerializer
            m_Serializer = New XmlSerializer(GetType(LandingRecordData))
            m_Serializer.Serialize(m_SWriter, m_LandingRecordData)

            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing


        Catch ex As Exception
            If Not m_SWriter Is Nothing Then m_SWriter.Close()
            If Not m_SWriter Is Nothing Then m_SWriter.Dispose()
            If Not m_SWriter Is Nothing Then m_SWriter = Nothing
            Record_SearchKeyword_Capture_Error(HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_CaptureClass_Errors.txt"), ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the referrer query in m_ReturnkeyWords and records the landing, the keyword and a
    ''' journal entry. Returns the keywords it found. The other ExtractKeyWords_ methods follow the
    ''' same steps with their own parameter names.
    ''' </summary>
    Public Function ExtractKeyWords_About(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        ' Stays Nothing when no keyword parameter is present. In that case Nothing is passed to
        ' all three updates and returned.
        Dim m_keyWords As String = Nothing
        ' Stays "1" when the referrer has no page parameter.
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name, m_value As String
        ' Each match is a separator (?, & or =), a name, an equals sign and a value, where neither
        ' name nor value may contain & or =. For ?terms=Red+Shoes&pg=2 the matches are terms with
        ' red+shoes and pg with 2. Values are not URL-decoded, so + and %20 stay as written. A
        ' value needs at least one character, so terms= followed directly by & yields no match for
        ' terms.
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        ' A Nothing referrer makes Regex.Matches throw ArgumentNullException here, before any
        ' record is written. An empty string gives zero matches and leaves the defaults.
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        m_value = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc

        ' With no matches, the keywords stay Nothing and the page stays "1", and all three updates
        ' still run.
        If m_matches.Count > 0 Then
            ' When a parameter appears more than once, or two names feed the same variable, the
            ' one that comes last in the referrer wins.
            For m_x = 0 To m_matches.Count - 1
                ' A name that none of the cases below lists is read and then ignored.
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                ' Names and values are both lowercased. Parameter names therefore match whatever
                ' their case, and keywords are always stored in lower case.
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name.ToLower
                    ' pg keeps the page text as given. pg=2 passes 2 to the landing record and "2"
                    ' to the journal.
                    Case "pg"
                        m_pageHit = m_value
                    Case "terms"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        ' The landing record is updated first, then the keyword record, and then a journal entry
        ' is added. An exception in one step leaves the later steps unwritten. CInt needs numeric
        ' page text: "2" gives 2, and a non-number throws here before any of the three is written.
        ' Nothing in this method catches that exception.
        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        ' CInt rounds fractional text half to even, so "2.5" gives 2 and "3.5" gives 4. Text
        ' beyond the Integer range, such as "3000000000", throws an OverflowException.
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        ' Only the keyword record and the journal receive the raw referrer. The landing record
        ' gets the parsed page number instead.
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        ' The journal receives the page as the original text, not the CInt result.
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        ' The result is the lowercased, still-encoded value, or Nothing when no keyword parameter
        ' matched.
        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads first as the page and q as the keywords. ?q=Maps&amp;first=3 records "maps" on page 3.
    ''' </summary>
    Public Function ExtractKeyWords_Alexa(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                ' Names were lowercased when read, so the Select compares them directly, and Q and
                ' q both match.
                Select Case m_name
                    Case "first"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page or b as the page and q or p as the keywords. ?q=tea&amp;page=2&amp;p=coffee
    ''' records "coffee" on page 2, because p comes after q.
    ''' </summary>
    Public Function ExtractKeyWords_Ask(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    ' page and b both set the page, and q and p both set the keywords. Whichever
                    ' comes later in the referrer wins.
                    Case "page"
                        m_pageHit = m_value
                    Case "b"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "p"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads start or page as the page and q or qs as the keywords, and puts ie rather than ei into
    ''' m_ei. ?q=maps&amp;start=2 records "maps" on page 2.
    ''' </summary>
    Public Function ExtractKeyWords_Aol(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    ' start and page both set the page, and q and qs both set the keywords. The
                    ' later one in the referrer wins.
                    Case "start"
                        m_pageHit = m_value
                    Case "page"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "qs"
                        m_keyWords = m_value
                    Case "ie"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads pn as the page and wd as the keywords. ?wd=abc&amp;pn=20 records "abc" with page 20,
    ''' the pn value passed on unchanged.
    ''' </summary>
    Public Function ExtractKeyWords_Baidu(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "pn"
                        m_pageHit = m_value
                    Case "wd"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads first or b as the page and p or q as the keywords. ?q=news&amp;first=11 records "news"
    ''' on page 11.
    ''' </summary>
    Public Function ExtractKeyWords_Bing(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    ' first and b both set the page, and p and q both set the keywords. The later
                    ' one in the referrer wins.
                    Case "first"
                        m_pageHit = m_value
                    Case "b"
                        m_pageHit = m_value
                    Case "p"
                        m_keyWords = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Here p is the page and q the keywords, the reverse of Bing and Yahoo, where p carries
    ''' keywords. ?q=jazz&amp;p=2 records "jazz" on page 2.
    ''' </summary>
    Public Function ExtractKeyWords_Cuil(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "p"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page. Both p and url can set the keywords, and the one later in the
    ''' referrer wins.
    ''' </summary>
    Public Function ExtractKeyWords_DoubleClick(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "p"
                        m_keyWords = m_value
                    Case "url"
                        ' Keeps the url value up to its first slash, so url=abc/def/ghi gives
                        ' "abc". A url value with no slash makes IndexOf return -1. Substring then
                        ' throws ArgumentOutOfRangeException out of this function before any
                        ' record is written.
                        m_keyWords = m_value.Substring(0, m_value.IndexOf("/"))
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function

    ''' <summary>
    ''' Reads page as the page and q as the keywords. ?q=golf&amp;page=3 records "golf" on page 3.
    ''' </summary>
    Public Function ExtractKeyWords_Excite_Int(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Takes web as the keywords and qi or b as the page from path segments, and the later one
    ''' wins.
    ''' </summary>
    Public Function ExtractKeyWords_Excite_US(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        ' This pattern reads '/'-separated path segments, not query pairs, so the query example in
        ' ExtractKeyWords_About does not apply here.
        Dim m_pattern As String = "[/](?<name>[^/]+)/(?<value>[^/]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        ' Segments pair up two at a time, starting at the first slash that is followed by text, so
        ' alignment matters. //host/search/web/red+shoes/qi/11 pairs host/search, web/red+shoes
        ' and qi/11, giving "red+shoes" on page 11. //host/web/red+shoes pairs only host/web, so
        ' no keywords are found.
        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "qi"
                        m_pageHit = m_value
                    Case "b"
                        m_pageHit = m_value
                    Case "web"
                        m_keyWords = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function

    ''' <summary>
    ''' Reads start, page or cd as the page and q or qs as the keywords, and the one later in the
    ''' referrer wins. ?q=hats&amp;start=20 records "hats" on page 20.
    ''' </summary>
    Public Function ExtractKeyWords_Google(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "start"
                        ' start, page and cd all feed the page, and the raw value is passed
                        ' through unchanged: start=10 is recorded as page 10.
                        m_pageHit = m_value
                    Case "page"
                        m_pageHit = m_value
                    Case "cd"
                        m_pageHit = m_value
                    Case "q"
                        If m_value = "" Then
                            m_keyWords = "adWords Running"
                        Else
                            m_keyWords = m_value
                        End If
                    ' qs is a second source of keywords. ?q=a&qs=b gives "b", and ?qs=b&q=a gives
                    ' "a".
                    Case "qs"
                        m_keyWords = m_value
                    Case "ie"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page, q as the keywords, and z as a second term joined on after them.
    ''' </summary>
    Public Function ExtractKeyWords_LATimes(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_pageHit As String = "1"
        Dim m_keyWords As String = Nothing
        Dim m_zip As String = Nothing
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "z"
                        m_zip = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        ' VB concatenates Nothing as an empty string, so the result is never Nothing. q=pizza with
        ' z=90012 gives "pizza 90012". q alone gives "pizza " with a trailing space, and neither
        ' gives " ".
        m_keyWords = m_keyWords & " " & m_zip

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page and cat as the keywords. ?cat=hotels&amp;page=2 records "hotels" on
    ''' page 2.
    ''' </summary>
    Public Function ExtractKeyWords_MapQuest(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "cat"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads pn as the page and searchfor as the keywords. ?searchfor=maps&amp;pn=4 records "maps"
    ''' on page 4.
    ''' </summary>
    Public Function ExtractKeyWords_MyWebSearch(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "pn"
                        m_pageHit = m_value
                    Case "searchfor"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Uses the same names as ExtractKeyWords_About, pg for the page and terms for the keywords, so
    ''' both record the same values for the same referrer text.
    ''' </summary>
    Public Function ExtractKeyWords_Smarter(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "pg"
                        m_pageHit = m_value
                    Case "terms"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page and query as the keywords. ?query=abc&amp;page=2 records "abc" on
    ''' page 2.
    ''' </summary>
    Public Function ExtractKeyWords_Sogou(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "query"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function

    ''' <summary>
    ''' Reads pi as the page and joins the c and l values into one keyword string. With no keywords
    ''' variable, m_categoryz carries the result.
    ''' </summary>
    Public Function ExtractKeyWords_SuperPages(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_pageHit As String = "1"
        Dim m_categoryz As String = Nothing
        Dim m_category As String = Nothing
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    ' pi=3 gives page 3, and without pi the page stays 1.
                    Case "pi"
                        m_pageHit = m_value
                    Case "l"
                        m_category = m_value
                    Case "c"
                        m_categoryz = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        ' The c value goes first, then l: c=plumbers and l=denver give "plumbers denver". A
        ' missing part concatenates as empty and leaves a leading or trailing space. The combined
        ' text is what all three records and the return value receive.
        m_categoryz = m_categoryz & " " & m_category

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_categoryz, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_categoryz, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_categoryz, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_categoryz
    End Function
    ''' <summary>
    ''' Reads data as the keywords. ?data=meteo records "meteo" on page 1.
    ''' </summary>
    Public Function ExtractKeyWords_Voila(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                ' No page parameter is read, so the page passed on is always 1.
                Select Case m_name
                    Case "data"
                        m_keyWords = m_value
                    Case "ie"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page and all[] as the keywords.
    ''' </summary>
    Public Function ExtractKeyWords_DomainTools(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    ' The name match includes the brackets, so only a literal "all[]" matches.
                    ' Because nothing is decoded, an encoded "all%5B%5D" does not match.
                    Case "all[]"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function


    ''' <summary>
    ''' Reads first or b as the page and q or p as the keywords. ?p=jobs&amp;b=11 records "jobs" on
    ''' page 11.
    ''' </summary>
    Public Function ExtractKeyWords_Yahoo(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    ' first and b both set the page, and q and p both set the keywords. The later
                    ' one in the referrer wins.
                    Case "first"
                        m_pageHit = m_value
                    Case "b"
                        m_pageHit = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "p"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Here p is the page and text the keywords, unlike Bing and Yahoo, where p holds keywords.
    ''' ?text=abc&amp;p=2 records "abc" on page 2.
    ''' </summary>
    Public Function ExtractKeyWords_Yandex(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_keyWords As String = Nothing
        Dim m_pageHit As String = "1"
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "p"
                        m_pageHit = m_value
                    Case "text"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    ''' <summary>
    ''' Reads page as the page, q as the search term, and g as a location appended after it.
    ''' </summary>
    Public Function ExtractKeyWords_YellowPages(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        Dim m_pageHit As String = "1"
        Dim m_keyWords As String = Nothing
        Dim m_state As String = Nothing
        Dim m_ei As String = Nothing
        Dim m_x As Integer = 0
        Dim m_name As String
        Dim m_pattern As String = "[\?&=](?<name>[^&=]+)=(?<value>[^&=]+)"
        Dim m_matches As MatchCollection = Regex.Matches(m_ReturnkeyWords, m_pattern)
        m_name = Nothing
        Dim m_JournelProc As HKB_Capture_Add_LandingJournal_Element_Proc
        Dim m_KeywordProc As HKB_Capture_Update_Keyword_Record_Proc
        Dim m_LandingRecordProc As HKB_Capture_Update_LandingRecord_Proc
        Dim m_value As String = Nothing

        If m_matches.Count > 0 Then
            For m_x = 0 To m_matches.Count - 1
                m_name = m_matches(m_x).Groups("name").ToString.ToLower
                m_value = m_matches(m_x).Groups("value").ToString.ToLower
                Select Case m_name
                    Case "page"
                        m_pageHit = m_value
                    Case "g"
                        m_state = m_value
                    Case "q"
                        m_keyWords = m_value
                    Case "ei"
                        m_ei = m_value
                End Select
            Next
        End If

        ' q comes first, then g: q=florist and g=ohio give "florist ohio". Without g the result
        ' ends in a space, and it is never Nothing.
        m_keyWords = m_keyWords & " " & m_state

        m_LandingRecordProc = New HKB_Capture_Update_LandingRecord_Proc
        m_LandingRecordProc.update_LandingRecord_XML(m_SearchCompany, m_keyWords, m_LandingPage, CInt(m_pageHit))
        m_KeywordProc = New HKB_Capture_Update_Keyword_Record_Proc
        m_KeywordProc.update_Keyword_Record_XML(m_SearchCompany, m_keyWords, m_LandingPage, m_Raw_Data)
        m_JournelProc = New HKB_Capture_Add_LandingJournal_Element_Proc
        m_JournelProc.Add_LandingJournel_Element(m_LandingPage, m_SearchCompany, m_keyWords, m_pageHit, m_Raw_Data, m_Source_IPAddress)

        Return m_keyWords
    End Function
    Public Function ExtractKeyWords_Other(ByVal m_ReturnkeyWords As String, ByVal m_SearchCompany As String, ByVal m_LandingPage As String, ByVal m_Raw_Data As String, ByVal m_Source_IPAddress As String) As String
        ' Records nothing and always returns Nothing. All parameters are ignored.
        Dim m_keyWords As String = Nothing
        Return m_keyWords

    End Function
    '**************************************************************


    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        ' Has the XmlNodeEventHandler signature, so it can be attached to
        ' XmlSerializer.UnknownNode. It only reads the node type and takes no other action.
        Dim m_nodeType As XmlNodeType = e.NodeType
    End Sub
    '**************************************************************
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        ' Has the XmlAttributeEventHandler signature, so it can be attached to
        ' XmlSerializer.UnknownAttribute. It only reads the attribute and takes no other action.
        Dim m_unknownAttriute As XmlAttribute = e.Attr
    End Sub
    ''' <summary>
    ''' Appends one entry to the given file, creating the file if it is missing. Any failure while
    ''' writing is swallowed, so this Sub never throws and is callable from a Catch block.
    ''' </summary>
    Private Sub Record_SearchKeyword_Capture_Error(ByVal m_ErrorLog_Path As String, ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        ' Declared outside the Try so that the Finally block can close a writer opened before a
        ' failure.
        Dim m_error As StreamWriter = Nothing
        Try

            Dim m_date As Date
            Dim m_time As Date

            ' CDate of the formatted text gives a midnight date for m_date and a time on the
            ' minimum date for m_time. When they are concatenated, VB writes only the date part of
            ' the first and only the time part of the second.
            m_date = CDate(Date.Now.ToString("yyyy-MM-dd"))
            ' Both texts are parsed back with CDate, so the logged format follows the server
            ' culture, not the yyyy-MM-dd and HH:mm:ss patterns used to build them.
            m_time = CDate(Date.Now.ToString("HH:mm:ss"))

            ' True opens the file in append mode and creates it if needed. The folder must already
            ' exist. If it does not, or another request holds the file open for writing, the
            ' constructor throws and the empty Catch drops the entry.
            m_error = New StreamWriter(m_ErrorLog_Path, True)

            ' Each entry is the date, " - ", the time, ": " and the message, followed by a line
            ' break and then the stack trace in square brackets.
            m_error.WriteLine(m_date & " - " & m_time & ": " & m_ErrorMessage & vbCrLf & "[" & m_StackTrace & "]")
            ' Close also flushes, so the explicit Flush only moves the write earlier. The Finally
            ' then closes again, which does no harm on a closed writer.
            m_error.Flush()
            m_error.Close()

        Catch ex As Exception

        Finally
            ' On a single-line If, all three colon-separated statements run only when m_error is
            ' set. This also runs after the normal Close in the Try.
            If Not m_error Is Nothing Then m_error.Close() : m_error.Dispose() : m_error = Nothing
        End Try
    End Sub

End Class
End Namespace
