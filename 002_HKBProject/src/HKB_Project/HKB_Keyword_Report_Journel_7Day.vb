' Reads the landing journal XML in ~/App_Data/HKB into LandingJournelData through XmlSerializer
' for a keyword report. get_Report_Count returns how many journal entries the file holds.
' create_Keyword_Statistics_Report copies each entry into a caller-supplied array and reduces each
' landing URL to a lower-case path. A caller takes the count first and sizes the array from it,
' because the second method reads the file again and writes by index. Both methods catch every
' exception, so a missing file, bad XML or absent HttpContext shows only as a count of 0 or a
' return of 1.
Imports System
Imports System.IO
Imports System.Web
Imports System.Xml.Serialization
Namespace HKB_Project
Public Class HKB_Keyword_Report_Journel_7Day

    ''' <summary>
    ''' Returns 0 on any failure as well as for an empty journal, so a zero count cannot tell the
    ''' two apart.
    ''' </summary>
    Public Function get_Report_Count()
        Dim m_Counter As Integer = 0
        Dim m_Reader As StreamReader = Nothing

        Try
            Dim m_FilePath As String = Nothing
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim m_LandingJournelDataLandingJournel_Array() As LandingJournelDataLandingJournel

            Dim m_Serializer As New XmlSerializer(GetType(LandingJournelData))

            ' The handlers have empty bodies, so unknown elements and attributes are only reported
            ' to them and deserialization carries on with the known members.
            AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            m_Reader = New StreamReader(m_FilePath)
            Dim m_LandingJournelData As New LandingJournelData

            m_LandingJournelData = CType(m_Serializer.Deserialize(m_Reader), LandingJournelData)

            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            m_LandingJournelDataLandingJournel_Array = m_LandingJournelData.LandingJournel
            ' If LandingJournel deserializes as Nothing, GetLength throws, the catch runs and the
            ' method returns 0.
            m_Counter = m_LandingJournelDataLandingJournel_Array.GetLength(0)
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If


        Catch ex As Exception
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
        End Try
        Return m_Counter
    End Function
    ''' <summary>
    ''' Fills kwls from index 0, one element per journal entry in file order, so kwls must be at
    ''' least as long as the journal. Returns 0 on success and 1 on any failure. Elements filled
    ''' before the failure stay in kwls.
    ''' </summary>
    Public Function create_Keyword_Statistics_Report(ByRef kwls() As structure_Keyword_Journal_7Day, ByVal m_Count As Integer) As Integer
        Dim m_Counter As Integer = 2
        Dim m_Reader As StreamReader = Nothing
        Try
            Dim m_FilePath As String = Nothing
            m_FilePath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/HKB/LandingJournel.xml")
            Dim m_LandingJournelDataLandingJournel_Array() As LandingJournelDataLandingJournel

            Dim m_Serializer As New XmlSerializer(GetType(LandingJournelData))

            AddHandler m_Serializer.UnknownNode, New XmlNodeEventHandler(AddressOf serializer_UnknownNode)
            AddHandler m_Serializer.UnknownAttribute, New XmlAttributeEventHandler(AddressOf serializer_UnknownAttribute)

            m_Reader = New StreamReader(m_FilePath)
            Dim m_LandingJournelData As New LandingJournelData

            m_LandingJournelData = CType(m_Serializer.Deserialize(m_Reader), LandingJournelData)

            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            m_LandingJournelDataLandingJournel_Array = m_LandingJournelData.LandingJournel
            Dim m_Max As Integer = m_LandingJournelDataLandingJournel_Array.GetLength(0)


            Dim m_Index As Integer
            'loop for pagename
            For m_Index = 0 To (m_Max - 1)
                Dim m_PageName As String = Nothing
                Dim m_PageNameIndex As Integer = m_LandingJournelDataLandingJournel_Array(m_Index).LandingPage.IndexOf("?")
                ' A "?" at index 0 is not treated as the start of a query, so such a value is kept
                ' whole.
                If m_PageNameIndex > 0 Then
                    m_PageName = m_LandingJournelDataLandingJournel_Array(m_Index).LandingPage.Substring(0, m_PageNameIndex).ToLower
                Else
                    m_PageName = m_LandingJournelDataLandingJournel_Array(m_Index).LandingPage.ToLower
                End If
                ' Removes the scheme text wherever it occurs in the string, not only at the start.
                m_PageName = Text.RegularExpressions.Regex.Replace(m_PageName, "http://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                m_PageName = Text.RegularExpressions.Regex.Replace(m_PageName, "https://", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim m_PagNameBeginningSlashIndex As Integer = m_PageName.IndexOf("/")
                ' The test is "> 1", so a value that already begins with "/" at index 0, such as
                ' the seed entry's "/", is kept as is. A slash at index 1 is also left in place.
                If m_PagNameBeginningSlashIndex > 1 Then
                    m_PageName = m_PageName.Substring(m_PagNameBeginningSlashIndex)
                End If

                ' Each element gets a new structure before its fields are set, so values from an
                ' earlier fill do not carry over. A kwls that is Nothing fails here and returns 1.
                kwls(m_Index) = New structure_Keyword_Journal_7Day
                kwls(m_Index).pageName = m_PageName
                kwls(m_Index).keyword_String = m_LandingJournelDataLandingJournel_Array(m_Index).Keyword_String
                ' Date, Count and Time are copied as stored; no entries are filtered by date here.
                kwls(m_Index).landingDate = m_LandingJournelDataLandingJournel_Array(m_Index).Date
                kwls(m_Index).landingCount = m_LandingJournelDataLandingJournel_Array(m_Index).Count
                kwls(m_Index).landingTime = m_LandingJournelDataLandingJournel_Array(m_Index).Time
                kwls(m_Index).searchEngineName = m_LandingJournelDataLandingJournel_Array(m_Index).SearchEngine
                kwls(m_Index).raw_Data = m_LandingJournelDataLandingJournel_Array(m_Index).Raw_Data
                kwls(m_Index).searchEngineIndex = m_LandingJournelDataLandingJournel_Array(m_Index).Index
                kwls(m_Index).sourceIPAddress = m_LandingJournelDataLandingJournel_Array(m_Index).Source_IPAddress
            Next


            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
            ' Reached only after every entry has been copied; otherwise the catch sets 1.
            m_Counter = 0

        Catch ex As Exception
            If Not m_Reader Is Nothing Then
                m_Reader.Close()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader.Dispose()
            End If

            If Not m_Reader Is Nothing Then
                m_Reader = Nothing
            End If
            m_Counter = 1
        End Try
        Return m_Counter
    End Function
    ''' <summary>
    ''' Receives unknown-element notifications from both deserializers and ignores them.
    ''' </summary>
    Protected Sub serializer_UnknownNode( _
 ByVal sender As Object, ByVal e As XmlNodeEventArgs)
    End Sub
    Protected Sub serializer_UnknownAttribute( _
        ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
        ' Reads the attribute but does nothing with it, so unknown attributes are ignored.
        Dim attr As System.Xml.XmlAttribute = e.Attr
    End Sub

End Class
End Namespace
