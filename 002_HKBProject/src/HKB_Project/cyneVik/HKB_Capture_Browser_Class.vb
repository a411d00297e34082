Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace HKB_Project.cyneVik
''' <summary>
''' Records each request's user agent, full address and client IP in the journal, after making sure
''' the folders and seed XML files exist.
''' </summary>
Public Class HKB_Capture_Browser_Class
    'The Capture_Browser_Class has one public function that is
    'now called by the App_Code/HKB_Global.aspx code. This was
    'changed on 20090430 due to memory leak in the ASP.NET 2 
    'environment. 
    '
    'The logic is this:
    '
    ' 1) Put this code in the BeginRequest in 
    '    the HKB_Global.aspx file.
    ' 2) Call the capture_BrowserAgent().
    ' 3) check to see if the cyneVik files and folders are there.
    '    if not make the folders and xml files.
    ' 4) add data into the BrowserJOurnel.xml file.
    '
    '
    '
#Region "Public functions"
    ''' <summary>
    ''' Runs the file and folder check on every call before it reads the request. Any exception is
    ''' written to the error log and not rethrown, so the request goes on.
    ''' </summary>
    Public Sub capture_BrowserAgent()
        '
        Dim bSuccess As Boolean = False
        '
        bSuccess = check_For_FilesAndFolders()
        '
        Dim bsuccess_Capture As Boolean = True
        Dim m_ClientBrowserCode As String = ""
        Dim decode_Landing_Page As String = ""
        Dim myUserHostAddress As String = ""
        Dim un_decoded_string As String = ""
        Dim this_String As String = ""
        Try
            ' A request with no User-Agent header is not journaled and logs no error.
            If System.Web.HttpContext.Current.Request.ServerVariables("http_user_agent") Is Nothing Then
                Exit Sub
            Else
                m_ClientBrowserCode = System.Web.HttpContext.Current.Request.ServerVariables("http_user_agent")
                decode_Landing_Page = System.Web.HttpContext.Current.Server.UrlDecode(m_ClientBrowserCode)
                myUserHostAddress = System.Web.HttpContext.Current.Request.UserHostAddress.ToString
                '
                ' HKB_Capture_Browser_Add_Browser_Journal_Proc
                '
                Dim default_Landing_Page As String = "/"
                If Not System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") Is Nothing Then
                    un_decoded_string = "http://" & System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME")
                    If Not System.Web.HttpContext.Current.Request.ServerVariables("URL") Is Nothing Then
                        un_decoded_string = un_decoded_string & System.Web.HttpContext.Current.Request.ServerVariables("URL")
                        If Not System.Web.HttpContext.Current.Request.QueryString Is Nothing Then
                            ' QueryString.ToString rebuilds the pairs as name=value joined by "&",
                            ' so the text can differ from what the client sent.
                            this_String = System.Web.HttpContext.Current.Request.QueryString.ToString
                            ' The "?" is added only for a non-empty query string, so an address
                            ' with no query string has no trailing "?".
                            If this_String <> "" Then
                                un_decoded_string = un_decoded_string & "?"
                                un_decoded_string = un_decoded_string & this_String
                            End If
                        End If
                    End If
                End If
                '
                ' the big run around and destruction of memory leaking.
                '
                Dim browser_journal As New HKB_Capture_Browser_Add_Browser_Journal_Proc
                ' The journal gets the user agent exactly as it arrived, with the full address and
                ' the client IP.
                browser_journal.add_BrowserJournal_Element(m_ClientBrowserCode, un_decoded_string, myUserHostAddress)
                ' The session's record of visited pages is kept in BrowserRecord.xml.
                Dim browser_record As New HKB_Capture_Browser_Update_Browser_Journal_Proc
                browser_record.update_BrowserRecord_XML(un_decoded_string)
            End If
        Catch ex As Exception
            record_BrowserCaptureClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
#End Region
    '
    '
#Region "Private functions"
    Private Function check_For_FilesAndFolders() As Boolean
        ' Test to see is the needed files and folders are there in thereal world application.
        '
        ' 1. Is the HKB folder there?
        ' 2. Is the data folder there?
        ' 3. Is the BrowserJournel.xml file there?
        ' 4. Is the BrowserRecord.xml file there?
        ' 
        ' This is the code that tryes to simulate the real world.
        '
        Dim bsuccess As Boolean = True
        ' Each file is checked on its own, and an existing file is never rewritten. The folders
        ' are made before either seed file is written because StreamWriter does not create missing
        ' directories.
        bsuccess = does_BrowserJournel_XML_Exist()
        If bsuccess = False Then
            does_Folders_Exist()
            make_BrowserJournel_XML()
            bsuccess = True
        End If
        bsuccess = does_BrowserRecord_XML_Exist()
        If bsuccess = False Then
            does_Folders_Exist()
            make_BrowserRecord_XML()
            bsuccess = True
        End If
    End Function
    '
    Private Function does_Folders_Exist() As Boolean
        ' We want to make sure that we have all the folders to allow
        ' the capture of the browser into the BrowserRecord.xml and BrowserJournel.xml files.
        ' 
        Try
            Dim bsuccess As Boolean = False
            Dim myDirectory_ As String = ""
            '
            myDirectory_ = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik")
            Dim myDirectoryInfo As New DirectoryInfo(myDirectory_)
            If Not myDirectoryInfo.Exists Then
                Dim di As DirectoryInfo = Directory.CreateDirectory((myDirectory_))
                di = Nothing
            End If
            '
            myDirectory_ = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB")
            Dim myDirectoryHKBInfo As New DirectoryInfo(myDirectory_)
            If Not myDirectoryHKBInfo.Exists Then
                Dim diHKB As DirectoryInfo = Directory.CreateDirectory((myDirectory_))
                diHKB = Nothing
            End If
            '
            myDirectory_ = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
            Dim myDirectoryHKBDataInfo As New DirectoryInfo(myDirectory_)
            If Not myDirectoryHKBDataInfo.Exists Then
                Dim diData As DirectoryInfo = Directory.CreateDirectory((myDirectory_))
                diData = Nothing
            End If
            '
            myDirectory_ = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/data")
            Dim myDirectoryHKBDataDataInfo As New DirectoryInfo(myDirectory_)
            If Not myDirectoryHKBDataDataInfo.Exists Then
                Dim diDataData As DirectoryInfo = Directory.CreateDirectory((myDirectory_))
                diDataData = Nothing
            End If
            '
            myDirectory_ = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
            Dim myDirectoryHKBImagesInfo As New DirectoryInfo(myDirectory_)
            If Not myDirectoryHKBImagesInfo.Exists Then
                Dim diImages As DirectoryInfo = Directory.CreateDirectory((myDirectory_))
                diImages = Nothing
            End If
            myDirectoryInfo = Nothing
            myDirectoryHKBInfo = Nothing
            myDirectoryHKBDataInfo = Nothing
            myDirectoryHKBDataDataInfo = Nothing
            myDirectoryHKBImagesInfo = Nothing
            Return bsuccess
        Catch ex As Exception
            record_BrowserCaptureClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Function
    '
    Private Sub make_BrowserJournel_XML()
        ' this is the function that make the first 
        ' file on the onset of the website.
        ' It is called if the BrowserJournel.xml file does not exist upon
        ' the first entry to open the website.
        '
        ' All later saving of data to the file will be done thrugh the other methods.
        '
        Dim browserJournel_StreamWritter As StreamWriter = Nothing
        Try
            Dim xmlString As String = ""
            '
            xmlString = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserJournel.xml")
            Dim browserJournel As New BrowserJournel
            browserJournel.Version = "2.0.0"
            browserJournel.CreationDate = Date.Now.ToString("yyyy-MM-dd")
            '
            Dim browserJournelBrowserJournelRecord As New BrowserJournelBrowserJournelRecord
            browserJournelBrowserJournelRecord.Browser = "Mozilla/5.0 (Windows; U; Windows NT 6.0; en-US; rv:1.9.0.6) Gecko/2009011913 Firefox/3.0.6"
            browserJournelBrowserJournelRecord.LandingPage = "/"
            browserJournelBrowserJournelRecord.Date = Date.Now.ToString("yyyy-MM-dd")
            ' Times use the 24-hour format, e.g. 14:05:09.
            browserJournelBrowserJournelRecord.Time = Date.Now.ToString("HH:mm:ss")
            browserJournelBrowserJournelRecord.Source_IPAddress = "0.0.0.0"
            Dim browserJournelBrowserJournelRecord_array(0) As BrowserJournelBrowserJournelRecord
            browserJournelBrowserJournelRecord_array(0) = browserJournelBrowserJournelRecord
            browserJournel.BrowserJournelRecord = browserJournelBrowserJournelRecord_array
            Dim browserJournel_Serializer As XmlSerializer = Nothing
            browserJournel_Serializer = New XmlSerializer(GetType(BrowserJournel))
            ' StreamWriter(path) creates the file, or replaces it if it exists, and writes UTF-8.
            browserJournel_StreamWritter = New StreamWriter(xmlString)
            browserJournel_Serializer.Serialize(browserJournel_StreamWritter, browserJournel)
            ' The writer is closed here so the file handle is released before the journal is next
            ' opened.
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter.Close()
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter.Dispose()
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter = Nothing
        Catch ex As Exception
            ' On failure the writer is closed as well, so the file is not kept locked by this
            ' request.
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter.Close()
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter.Dispose()
            If Not browserJournel_StreamWritter Is Nothing Then browserJournel_StreamWritter = Nothing
            record_BrowserCaptureClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
    '
    Private Sub make_BrowserRecord_XML()
        ' this is the function that makes the first 
        ' file on the onset of the website.
        ' It is called if the BrowserRecord.xml file does not exist upon
        ' the first entry to open the website.
        '
        ' All later saving of data to the file will be done thrugh the other methods.
        '
        Try
            Dim xmlString As String = ""
            '
            xmlString = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserRecord.xml")
            ' The seed record file nests one visit entry inside one session entry, so both arrays
            ' hold exactly one element.
            Dim browserRecord As New Browser_Record
            browserRecord.Version = "2.0.0"
            browserRecord.CreationDate = Date.Now.ToString("yyyy-MM-dd")
            '
            Dim browserRecordBrowser_Record_Data As New Browser_RecordBrowser_Record_Data
            ' If session state is not available when this runs, Session is Nothing and the
            ' exception goes to the error log. BrowserRecord.xml is then not written, so the
            ' existence check tries again on the next request.
            browserRecordBrowser_Record_Data.Session_ID = System.Web.HttpContext.Current.Session.SessionID
            browserRecordBrowser_Record_Data.Session_Date = Date.Now.ToString("yyyy-MM-dd")
            browserRecordBrowser_Record_Data.Session_Time = Date.Now.ToString("HH:mm:ss")
            '
            Dim browserRecordBrowser_Record_DataBrowser_VisitData As New Browser_RecordBrowser_Record_DataBrowser_VisitData
            browserRecordBrowser_Record_DataBrowser_VisitData.Browser_Agent = "Mozilla/5.0 (Windows; U; Windows NT 6.0; en-US; rv:1.9.0.6) Gecko/2009011913 Firefox/3.0.6"
            browserRecordBrowser_Record_DataBrowser_VisitData.Landing_Page = "/"
            browserRecordBrowser_Record_DataBrowser_VisitData.Source_IPAddress = "0.0.0.0"
            browserRecordBrowser_Record_DataBrowser_VisitData.Visit_Date = Date.Now.ToString("yyyy-MM-dd")
            browserRecordBrowser_Record_DataBrowser_VisitData.Visit_Time = Date.Now.ToString("HH:mm:ss")
            ' The seed visit entry starts its counter at 0.
            browserRecordBrowser_Record_DataBrowser_VisitData.Visit_Counter = 0
            Dim browserRecordBrowser_Record_DataBrowser_VisitData_array(0) As Browser_RecordBrowser_Record_DataBrowser_VisitData
            browserRecordBrowser_Record_DataBrowser_VisitData_array(0) = browserRecordBrowser_Record_DataBrowser_VisitData
            browserRecordBrowser_Record_Data.Browser_VisitData = browserRecordBrowser_Record_DataBrowser_VisitData_array
            Dim browserRecordBrowser_Record_Data_array(0) As Browser_RecordBrowser_Record_Data
            browserRecordBrowser_Record_Data_array(0) = browserRecordBrowser_Record_Data
            browserRecord.Browser_Record_Data = browserRecordBrowser_Record_Data_array
            Dim browserRecord_Serializer As XmlSerializer = Nothing
            browserRecord_Serializer = New XmlSerializer(GetType(Browser_Record))
            Dim browserRecord_StreamWritter As StreamWriter = Nothing
            browserRecord_StreamWritter = New StreamWriter(xmlString)
            browserRecord_Serializer.Serialize(browserRecord_StreamWritter, browserRecord)
            browserRecord_StreamWritter.Close()
            browserRecord_StreamWritter.Dispose()
            browserRecord_StreamWritter = Nothing
            browserRecord_Serializer = Nothing
            browserRecord = Nothing
            '
            ' The userInfo file is formed and loaded at first launch. Only
            ' when the user changes and submits new information to the file
            ' does the file get updated. We therefore should not be encumbered
            ' by threading the creation and keeping access to a particular file in a
            ' single tread.
            '
        Catch ex As Exception
            record_BrowserCaptureClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
    '
    Private Function does_BrowserJournel_XML_Exist() As Boolean
        '
        ' Does the BrowserJournel.xml file exist on the disk.
        '
        Dim bsuccess As Boolean = False
        Dim xmlString As String = ""
        Dim do_Files_Exist_FileInfo As FileInfo
        ' This path must match the one in make_BrowserJournel_XML, or the file would be reseeded
        ' on every request.
        xmlString = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserJournel.xml")
        do_Files_Exist_FileInfo = New FileInfo(xmlString)
        If do_Files_Exist_FileInfo.Exists Then
            bsuccess = True
        Else
            bsuccess = False
        End If
        do_Files_Exist_FileInfo = Nothing
        Return bsuccess
    End Function
    '
    Private Function does_BrowserRecord_XML_Exist() As Boolean
        '
        ' Does the BrowserRecord.xml file exist on the disk.
        '
        Dim bsuccess As Boolean = False
        Dim xmlString As String = ""
        Dim do_Files_Exist_FileInfo As FileInfo
        ' This path must match the one in make_BrowserRecord_XML for the same reason.
        xmlString = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/BrowserRecord.xml")
        do_Files_Exist_FileInfo = New FileInfo(xmlString)
        If do_Files_Exist_FileInfo.Exists Then
            bsuccess = True
        Else
            bsuccess = False
        End If
        do_Files_Exist_FileInfo = Nothing
        Return bsuccess
    End Function
    '
    ' Here are the two funntion needed to test is an xml file is
    ' correctly formed. If the user has made a mistake and
    ' overwrites some portion of the xml file or an update replaces
    ' and xml file - these functions allow us to see if we have a
    ' valid xml file or not.
    '
    '
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    '
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As XmlAttribute = e.Attr
    End Sub
    '
    ' ############################### error logging ########################################################
    '
    Private Sub record_BrowserCaptureClass_Error(ByVal m_ErrorMessage As String, ByVal m_StackTrace As String)
        ' this is the error handler part
        Try
            Dim m_FileName As String = ""
            '
            m_FileName = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/BrowserCapture_Class_Errors.txt")
            Dim temp_ErrDate As Date = Date.Now
            Dim ErrDate As Date = temp_ErrDate.ToString("yyyy-MM-dd")
            temp_ErrDate = Date.Now
            Dim ErrTime As Date = temp_ErrDate.ToString("HH:mm:ss")
            '
            ' need to open the text file for writing
            '
            Dim vExceptionLog As StreamWriter
            ' Opening with append set to True creates the log file if it is missing and adds to
            ' the end otherwise.
            vExceptionLog = New StreamWriter(m_FileName, True)
            ' Each entry is "date - time: message", then the stack trace in square brackets on the
            ' next line.
            vExceptionLog.WriteLine(ErrDate & " - " & ErrTime & ": " & m_ErrorMessage & ControlChars.CrLf & "[" & m_StackTrace & "]")
            vExceptionLog.Flush()
            vExceptionLog.Close()
            vExceptionLog = Nothing
        Catch ex As Exception
            ' the error log could not be written; there is nowhere left to report this
        End Try
    End Sub
#End Region
End Class
End Namespace
