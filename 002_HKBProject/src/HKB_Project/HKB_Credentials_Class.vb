Imports System.IO
Imports System.Xml
Imports System.Web
Imports System.Net.Mail
Imports System.Security
Imports System.Security.Permissions
Imports System.Xml.Serialization
Imports HKB_Project.HKB

Namespace HKB_Project
Public Class HKB_Credentials_Class
    'framework instance variable and classes
    Public Sub New()
    End Sub
    Public Function submit_Login(m_Q1 As String, m_Q2 As String) As Integer
        Dim reader As System.IO.StreamReader = Nothing
        Dim login_Array As credentialsRegistered_users() = Nothing
        Dim int As Integer = 0
        Dim credentials_Object As credentials = Nothing
        Dim code_Attempt As String = Nothing
        Dim token_Attempt As String = Nothing
        Dim login_Value As Integer = 2 'intital value of 2 means file error
        Dim appRoot As String = Nothing
        Dim file As FileInfo = Nothing
        Dim serializer As XmlSerializer = Nothing

        Try
            '"datatype as integer is the return code since it is a function"
            'first return code of 0 means user has been granted access to the site
            'a return code of 1 means no registered user matched the credentials

            appRoot = HttpContext.Current.Server.MapPath("~/App_Data/HKB/hkb_credentials.xml")
            serializer = New XmlSerializer(GetType(credentials))
            AddHandler serializer.UnknownNode, AddressOf serializer_UnknownNode
            AddHandler serializer.UnknownAttribute, AddressOf serializer_UnknownAttribute

            'define the reader var that "reads" the file name file path and which serializer class to use.
            reader = New System.IO.StreamReader(appRoot)

            'instantiate credentials object to hold deserialized data
            credentials_Object = New credentials
            credentials_Object = DirectCast(serializer.Deserialize(reader), credentials)

            'must close the file first, and then access the nodes of the class for assignment
            If Not (reader Is Nothing) Then
                reader.Close()
            End If

            'after the file has been closed this is where the values of the nodes are put into local variables.
            login_Array = Nothing
            login_Array = credentials_Object.registered_users
            int = login_Array.GetLength(0)
            code_Attempt = Nothing
            token_Attempt = Nothing

            'parse array of credentials and perform match operation
            For int = 0 To int - 1
                code_Attempt = login_Array(int).code
                token_Attempt = login_Array(int).token

                'both the code and the token must match a registered user
                If (String.Compare(code_Attempt, m_Q1, True) = 0) And (String.Compare(token_Attempt, m_Q2, True) = 0) Then
                    login_Value = 0
                    Exit For
                Else
                    login_Value = 1
                End If
            Next

            'clean up reader object
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader = Nothing
            End If

            'clean up actual class instances with dynamic arrays
            credentials_Object = Nothing

        Catch ex As Exception
            If Not (reader Is Nothing) Then
                reader.Close()
            End If
            Record_Login_Class_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try

        'Return value to calling script
        Return login_Value
    End Function
    Public Function check_Files_And_Folders() As Boolean
        Dim did_Check As Boolean = False

        'create folder structure to hold files - if no directories exist
        did_Check = does_folderStructure_Exist()
        'create xml file if it doesn't exist
        did_Check = does_Credentials_XMLExist()
        'if the file doesn't exist then it needs to be created
        If Not did_Check Then
            Call create_Credentials_XMLFile()
            did_Check = True
        End If
        'Return value to calling script
        Return did_Check
    End Function

    'these components check to see if the needed files exist and the folder structure used to store the files are all accounted for.
    Private Function does_folderStructure_Exist() As Boolean
        Dim x_obj_current As HttpContext = HttpContext.Current
        Try

            Dim path As String = Nothing
            Dim di As DirectoryInfo = Nothing
            Dim di_hbk As DirectoryInfo = Nothing
            Dim di_logs As DirectoryInfo = Nothing
            Dim di_current As DirectoryInfo = Nothing
            Dim di_images As DirectoryInfo = Nothing
            Dim di_cyneVik_logs As DirectoryInfo = Nothing
            Dim di_cyneVik_hkb As DirectoryInfo = Nothing
            Dim di_cyneVik_images As DirectoryInfo = Nothing

            '"create the file structure to hold the file if it doesn't exist"
            path = x_obj_current.Server.MapPath("~/App_Data")
            di_current = New DirectoryInfo(path)

            If Not di_current.Exists Then
                di_current = System.IO.Directory.CreateDirectory(path)
                di_current = Nothing
            End If
            path = x_obj_current.Server.MapPath("~/App_Data/HKB")
            di_logs = New DirectoryInfo(path)

            If Not di_logs.Exists Then
                di_logs = System.IO.Directory.CreateDirectory(path)
                di_logs = Nothing
            End If

            '"create the file structure to log system related errors for the hkb project"
            path = x_obj_current.Server.MapPath("~/cyneVik")
            di_cyneVik_logs = New DirectoryInfo(path)

            If Not di_cyneVik_logs.Exists Then
                di_cyneVik_logs = System.IO.Directory.CreateDirectory(path)
                di_cyneVik_logs = Nothing
            End If

            path = x_obj_current.Server.MapPath("~/cyneVik/HKB")
            di_cyneVik_hkb = New DirectoryInfo(path)

            If Not di_cyneVik_hkb.Exists Then
                di_cyneVik_hkb = System.IO.Directory.CreateDirectory(path)
                di_cyneVik_hkb = Nothing
            End If

            path = x_obj_current.Server.MapPath("~/cyneVik/HKB/logs")
            di_hbk = New DirectoryInfo(path)

            If Not di_hbk.Exists Then
                di_hbk = System.IO.Directory.CreateDirectory(path)
                di_hbk = Nothing
            End If

            path = x_obj_current.Server.MapPath("~/cyneVik/HKB/images")
            di_cyneVik_images = New DirectoryInfo(path)

            If Not di_cyneVik_images.Exists Then
                di_cyneVik_images = System.IO.Directory.CreateDirectory(path)
                di_cyneVik_images = Nothing
            End If

            'clean up objects
            di_current = Nothing
            di_logs = Nothing
            di_cyneVik_logs = Nothing
            di_cyneVik_hkb = Nothing
            di_hbk = Nothing
            di_cyneVik_images = Nothing

        Catch ex As Exception
            'record system error
            Record_Login_Class_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
        Return Nothing
    End Function
    Private Function does_Credentials_XMLExist() As Boolean
        Dim does_Credential_File_Exist As Boolean = False
        Dim file_Path As String = Nothing
        Dim cred_File As FileInfo = Nothing
        file_Path = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/hkb_credentials.xml")
        cred_File = New FileInfo(file_Path)

        If cred_File.Exists Then
            does_Credential_File_Exist = True
        Else
            does_Credential_File_Exist = False
        End If

        cred_File = Nothing

        Return does_Credential_File_Exist
    End Function
    Private Sub create_Credentials_XMLFile()
        Dim writer As StreamWriter = Nothing
        Dim file_Path As String = Nothing
        Dim reg_user_row0 As credentialsRegistered_users = Nothing
        Dim cred As credentials = Nothing
        Dim cred_Array As credentialsRegistered_users() = Nothing
        Dim mySerializer, mySerializer1 As XmlSerializer
        Try
            file_Path = HttpContext.Current.Server.MapPath("~/App_Data/HKB/hkb_credentials.xml")

            cred = New credentials
            cred.Version = "2.0.0"

            reg_user_row0 = New credentialsRegistered_users
            reg_user_row0.code = "admin"
            reg_user_row0.token = "0000"
            reg_user_row0.slevel = 5
            reg_user_row0.enabled = True
            reg_user_row0.odate = Date.Now.ToString("yyyy-MM-dd")

            'the default registered user is placed in the array that gets serialized into the xml file
            cred_Array = {reg_user_row0}
            cred.registered_users = cred_Array

            mySerializer1 = New XmlSerializer(GetType(credentials))
            mySerializer = Nothing
            mySerializer = New XmlSerializer(GetType(credentials))

            writer = New StreamWriter(file_Path)

            mySerializer.Serialize(writer, cred)

            'clean up writer object
            If writer IsNot Nothing Then
                writer.Close()
            End If
            If writer IsNot Nothing Then
                writer.Dispose()
            End If
            If writer IsNot Nothing Then
                writer = Nothing
            End If

        Catch ex As Exception
            If writer IsNot Nothing Then
                writer.Close()
            End If
            If writer IsNot Nothing Then
                writer.Dispose()
            End If
            If writer IsNot Nothing Then
                writer = Nothing
            End If
            Record_Login_Class_Error(ex.Message.ToString, ex.StackTrace.ToString)
        End Try
    End Sub
    Protected Sub serializer_UnknownNode(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
        Dim xTemp As HttpContext = HttpContext.Current
    End Sub
    Protected Sub serializer_UnknownAttribute(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        Dim xTemp As HttpContext = HttpContext.Current
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

    'this is a private method to record system errors for this class of the HKB framework.
    Private Sub Record_Login_Class_Error(ByVal ErrorMessage As String, ByVal StackTrace As String)
        Dim date_Post As Date = Nothing
        Dim time_Post As Date = Nothing
        Dim file_Path As String = Nothing
        Dim currentLogFile As StreamWriter = Nothing

        Try
            file_Path = Nothing

            file_Path = System.Web.HttpContext.Current.Server.MapPath("~/cyneVik/HKB/logs/HKB_Login_Class_Errors.txt")

            date_Post = Date.Now.ToString("yyyy-MM-dd")
            time_Post = Date.Now.ToString("HH:mm:ss")
            currentLogFile = New StreamWriter(file_Path, True)
            currentLogFile.WriteLine(CStr(date_Post) & " - " & CStr(time_Post) & ": " & ErrorMessage & vbCrLf & "[" & StackTrace & "]")
            currentLogFile.Flush()
            currentLogFile.Close()
            currentLogFile = Nothing

        Catch err As Exception

            'the error log itself could not be written, so there is nowhere left to record the error

        End Try
    End Sub

End Class
End Namespace
