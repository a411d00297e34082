' Prepares the folders the HKB keyword feature needs under the web application root and seeds its
' two XML data files. check_For_FilesAndFolders is the entry point. It first creates the
' ~/App_Data/HKB and ~/cyneVik/HKB folder trees. It then writes LandingKeyword.xml and
' LandingJournel.xml only where each is missing, each with a single starter record built from the
' serializable data classes. Paths come from HttpContext.Current.Server.MapPath, so the code runs
' inside an ASP.NET request. Methods with a Try block append failures to a text log under
' ~/cyneVik/HKB/logs and return normally.
Imports System
Imports System.Web
Imports System.IO
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Namespace HKB_Project.cyneVik
Public Class HKB_Keyword_Class

#Region "variables/properties"

#End Region

#Region "constructor"
#End Region

#Region "methods"

#Region "control methods"
    ''' <summary>
    ''' Folders are created first because StreamWriter does not create a missing directory, so the
    ''' file writes would otherwise fail into the log. Returns True whenever it finishes, even if a
    ''' make_ call failed, since those methods log and swallow their errors. An exception from
    ''' MapPath in an existence check is not caught here.
    ''' </summary>
    Public Function check_For_FilesAndFolders() As Boolean
        ' The Boolean result is discarded; only the side effect of creating folders is used.
        Me.does_Folders_Exist()
        'create the feature files if the do not exist
        Dim m_Exists As Boolean = True
        m_Exists = Me.does_LandingKeyword_XMLExist()
        If m_Exists = False Then
            Me.make_LandingKeyword_XMLFile()
            m_Exists = True
        End If

        'landing Journel
        m_Exists = Me.does_LandingJournel_XMLExist()
        If m_Exists = False Then
            Me.make_LandingJournel_XMLFile()
            m_Exists = True
        End If
        Return m_Exists
    End Function
    ''' <summary>
    ''' Creates whichever of ~/App_Data, ~/App_Data/HKB, ~/cyneVik, ~/cyneVik/HKB and its logs and
    ''' images subfolders are missing, parent first. Returns False on success and after a logged
    ''' failure alike.
    ''' </summary>
    Private Function does_Folders_Exist() As Boolean
        Try
            Dim m_IsBuilt As Boolean = False
            'check or create the ~/app_data directory
            Dim m_DirectoryPath As String = System.Web.HttpContext.Current.Server.MapPath("~/App_Data")
            Dim m_DirectoryInfo As New DirectoryInfo(m_DirectoryPath)
            ' Existing folders and their contents are left untouched; only a missing folder is
            ' created.
            If m_DirectoryInfo.Exists = False Then
                Dim m_DirectoryInfo2 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo2 = Nothing
            End If
            'check or create the ~/App_Data/HKB directory
            m_DirectoryPath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB")
            Dim m_DirectoryInfo3 As New DirectoryInfo(m_DirectoryPath)
            If m_DirectoryInfo3.Exists = False Then
                Dim m_DirectoryInfo4 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo4 = Nothing
            End If

            'check or create the ~/cyneVik directory
            m_DirectoryPath = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik")
            Dim m_DirectoryInfo5 As New DirectoryInfo(m_DirectoryPath)
            If m_DirectoryInfo5.Exists = False Then
                Dim m_DirectoryInfo6 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo6 = Nothing
            End If

            'check or create the ~/cyneVik/HKB directory
            m_DirectoryPath = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB")
            Dim m_DirectoryInfo7 As New DirectoryInfo(m_DirectoryPath)
            If m_DirectoryInfo7.Exists = False Then
                Dim m_DirectoryInfo8 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo8 = Nothing
            End If
            'check or create the ~/cyneVik/HKB/logs directory
            m_DirectoryPath = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs")
            Dim m_DirectoryInfo9 As New DirectoryInfo(m_DirectoryPath)
            If m_DirectoryInfo9.Exists = False Then
                Dim m_DirectoryInfo10 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo10 = Nothing
            End If

            'check or create the ~/cyneVik/HKB/images directory
            m_DirectoryPath = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/images")
            Dim m_DirectoryInfo11 As New DirectoryInfo(m_DirectoryPath)
            If m_DirectoryInfo11.Exists = False Then
                Dim m_DirectoryInfo12 As DirectoryInfo = System.IO.Directory.CreateDirectory(m_DirectoryPath)
                m_DirectoryInfo12 = Nothing
            End If

            m_DirectoryInfo = Nothing
            m_DirectoryInfo3 = Nothing
            m_DirectoryInfo5 = Nothing
            m_DirectoryInfo7 = Nothing
            m_DirectoryInfo9 = Nothing
            m_DirectoryInfo11 = Nothing

            Return m_IsBuilt
        Catch ex As Exception
            ' The error log lives in ~/cyneVik/HKB/logs. If this method failed before that folder
            ' existed, the log write fails too and is swallowed, so the failure leaves no trace.
            Me.record_KeywordClass_Error(ex.Message.ToString, ex.StackTrace.ToString)

        End Try

    End Function
    Private Function does_LandingKeyword_XMLExist() As Boolean

        Dim m_Exists As Boolean = False
        Dim m_FilePath As String = Nothing
        ' Only reports whether the file exists and does not check its content. An empty or
        ' malformed file still counts as present and is never rebuilt by
        ' check_For_FilesAndFolders.
        m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")
        Dim m_FileInfo As New FileInfo(m_FilePath)
        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing
        Return m_Exists
    End Function
    Private Function does_LandingJournel_XMLExist() As Boolean
        Dim m_Exists As Boolean = False
        Dim m_FilePath As String = Nothing
        ' Checks the same path that HKB_Keyword_Report_Journel_7Day reads the journal from.
        m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
        Dim m_FileInfo As New FileInfo(m_FilePath)
        If m_FileInfo.Exists = True Then
            m_Exists = True
        Else
            m_Exists = False
        End If
        m_FileInfo = Nothing
        Return m_Exists
    End Function

    ''' <summary>
    ''' Builds a Landing_Keyword_Data object holding one landing record for "/". That record holds
    ''' one keyword record with Count 1, and all dates are today as yyyy-MM-dd. The object is
    ''' serialized over the target path.
    ''' </summary>
    Private Sub make_LandingKeyword_XMLFile()
        '<?xml version="1.0" standalone="yes"?>
        '<Landing_Keyword_Data version="2.0.0">
        '    <FileVersion>2.0.0</FileVersion>
        '    <CreationDate>2009-02-06</CreationDate>
        '    <Landing_Record>
        '        <FirstLanding>2009-02-06</FirstLanding>
        '        <SearchEngine>google.com</SearchEngine>
        '        <RawData>http://www.google.com</RawData>
        '        <Keyword_Record>
        '            <Count>1</Count>
        '            <Keyword>starter seed</Keyword>
        '            <SearchEngine>google.com</SearchEngine>
        '            <RawData>http://www.google.com</RawData>
        '            <DateLanded>2009-02-06</DateLanded>
        '        </Keyword_Record>
        '        <LandingPage>/</LandingPage>
        '    </Landing_Record>
        '</Landing_Keyword_Data>

        Dim m_StreamWriter As StreamWriter = Nothing
        Try
            Dim m_FilePath As String = Nothing
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingKeyword.xml")

            Dim m_Landing_Keyword_Data As New Landing_Keyword_Data
            m_Landing_Keyword_Data.Version = "2.0.0"
            m_Landing_Keyword_Data.CreationDate = DateTime.Now.ToString("yyyy-MM-dd")
            m_Landing_Keyword_Data.FileVersion = "2.0.0"

            Dim m_Landing_Keyword_DataLanding_Record As New Landing_Keyword_DataLanding_Record
            m_Landing_Keyword_DataLanding_Record.LandingPage = "/"
            m_Landing_Keyword_DataLanding_Record.SearchEngine = "google.com"
            m_Landing_Keyword_DataLanding_Record.FirstLanding = DateTime.Now.ToString("yyyy-MM-dd")
            m_Landing_Keyword_DataLanding_Record.RawData = "http://www.google.com"

            Dim m_Landing_Keyword_DataLanding_RecordKeyword_Record As New Landing_Keyword_DataLanding_RecordKeyword_Record
            m_Landing_Keyword_DataLanding_RecordKeyword_Record.Count = 1
            m_Landing_Keyword_DataLanding_RecordKeyword_Record.Keyword = "starter seed"
            m_Landing_Keyword_DataLanding_RecordKeyword_Record.SearchEngine = "google.com"
            m_Landing_Keyword_DataLanding_RecordKeyword_Record.RawData = "http://www.google.com"
            m_Landing_Keyword_DataLanding_RecordKeyword_Record.DateLanded = DateTime.Now.ToString("yyyy-MM-dd")

            ' In VB, Dim x(0) declares a one-element array with upper bound 0, so each array holds
            ' exactly the one starter record.
            Dim m_Landing_Keyword_DataLanding_RecordKeyword_Record_Array(0) As Landing_Keyword_DataLanding_RecordKeyword_Record
            m_Landing_Keyword_DataLanding_RecordKeyword_Record_Array(0) = m_Landing_Keyword_DataLanding_RecordKeyword_Record
            m_Landing_Keyword_DataLanding_Record.Keyword_Record = m_Landing_Keyword_DataLanding_RecordKeyword_Record_Array

            Dim m_Landing_Keyword_DataLanding_Record_Array(0) As Landing_Keyword_DataLanding_Record
            m_Landing_Keyword_DataLanding_Record_Array(0) = m_Landing_Keyword_DataLanding_Record
            m_Landing_Keyword_Data.Landing_Record = m_Landing_Keyword_DataLanding_Record_Array

            Dim m_Serializer As New XmlSerializer(GetType(Landing_Keyword_Data))
            Dim m_Landing_Keyword_DataSerializer As XmlSerializer = Nothing
            m_Landing_Keyword_DataSerializer = New XmlSerializer(GetType(Landing_Keyword_Data))
            ' StreamWriter(path) creates or overwrites the file, so a present file would be
            ' replaced. check_For_FilesAndFolders only calls this method when the file is missing.
            m_StreamWriter = New StreamWriter(m_FilePath)
            m_Landing_Keyword_DataSerializer.Serialize(m_StreamWriter, m_Landing_Keyword_Data)

            ' Closing the writer flushes the serialized XML to disk before any reader opens the
            ' same file.
            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Close()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Dispose()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter = Nothing
            End If
        Catch ex As Exception

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Close()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Dispose()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter = Nothing
            End If
            Me.record_KeywordClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
    Public Sub make_LandingJournel_XMLFile()
        '<?xml version="1.0" standalone="yes"?>
        '<LandingJournelData version="1.0.0">
        '  <LandingJournel>
        '    <Index>1</Index>
        '    <Date>2008-11-25</Date>
        '    <Time>07:01:24.8810000</Time>
        '    <Count>1</Count>
        '    <SearchEngine>google.com</SearchEngine>
        '  </LandingJournel>
        '</LandingJournelData>
        Dim m_StreamWriter As StreamWriter = Nothing
        Try
            Dim m_FilePath As String = Nothing
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")

            Dim m_LandingJournelData As New LandingJournelData
            m_LandingJournelData.Version = "2.0.0"

            Dim m_LandingJournelDataLandingJournel As New LandingJournelDataLandingJournel
            m_LandingJournelDataLandingJournel.LandingPage = "/"
            m_LandingJournelDataLandingJournel.SearchEngine = "google.com"
            m_LandingJournelDataLandingJournel.Keyword_String = "starter seed string"
            m_LandingJournelDataLandingJournel.Raw_Data = "http://www.site.example"
            m_LandingJournelDataLandingJournel.Date = DateTime.Now.ToString("yyyy-MM-dd")
            m_LandingJournelDataLandingJournel.Time = DateTime.Now.ToString("HH:mm:ss")
            m_LandingJournelDataLandingJournel.Count = 0
            m_LandingJournelDataLandingJournel.Index = 0
            m_LandingJournelDataLandingJournel.Source_IPAddress = "0.0.0.0"

            Dim m_LandingJournelDataLandingJournel_Array(0) As LandingJournelDataLandingJournel
            m_LandingJournelDataLandingJournel_Array(0) = m_LandingJournelDataLandingJournel

            m_LandingJournelData.LandingJournel = m_LandingJournelDataLandingJournel_Array

            Dim m_Serializer As New XmlSerializer(GetType(LandingJournelData))
            Dim m_LandingJournelDataSerializer As XmlSerializer = Nothing
            m_LandingJournelDataSerializer = New XmlSerializer(GetType(LandingJournelData))
            m_StreamWriter = New StreamWriter(m_FilePath)
            m_LandingJournelDataSerializer.Serialize(m_StreamWriter, m_LandingJournelData)

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Close()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Dispose()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter = Nothing
            End If
        Catch ex As Exception

            ' If Serialize fails after the StreamWriter has opened the file, an empty or partly
            ' written LandingJournel.xml stays on disk. The existence check then counts it as
            ' present, so it is not rebuilt.
            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Close()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter.Dispose()
            End If

            If Not m_StreamWriter Is Nothing Then
                m_StreamWriter = Nothing
            End If
            Me.record_KeywordClass_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub

#Region "serializer event handlers"
    ''' <summary>
    ''' Empty handler: an unknown element reported to it is ignored.
    ''' </summary>
    Protected Sub serializer_UnknownNode( _
     ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    Protected Sub serializer_UnknownAttribute( _
        ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub
#End Region

#End Region
#End Region

#Region "support functions"

    ''' <summary>
    ''' Appends one entry per call to HKB_Keyword_Class_Errors.txt in the form "yyyy-MM-dd -
    ''' HH:mm:ss: message", followed by a line with the stack trace in square brackets. Any failure
    ''' while logging, including a missing logs folder or no current HttpContext, is caught and
    ''' swallowed here, so the method itself does not throw.
    ''' </summary>
    Private Sub record_KeywordClass_Error(ByVal ErrorMessage As String, ByVal StackTrace As String)
        Dim m_HttpContext As HttpContext = HttpContext.Current
        Dim m_FilePathName As String = Nothing
        Dim m_StreamWriter As StreamWriter = Nothing
        Try
            Dim m_Date As String = Nothing
            Dim m_Time As String = Nothing

            m_FilePathName = m_HttpContext.Server.MapPath("~/cyneVik/HKB/logs/HKB_Keyword_Class_Errors.txt")

            m_Date = DateTime.Now.ToString("yyyy-MM-dd")
            m_Time = DateTime.Now.ToString("HH:mm:ss")
            ' The True argument opens the file for appending and creates it if absent, so earlier
            ' entries are kept.
            m_StreamWriter = New StreamWriter(m_FilePathName, True)
            ' vbCrLf splits each entry into two lines before WriteLine adds its own line break.
            m_StreamWriter.WriteLine(m_Date & " - " & m_Time & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
            m_StreamWriter.Flush()
            m_StreamWriter.Close()
            m_StreamWriter = Nothing

        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
End Namespace
