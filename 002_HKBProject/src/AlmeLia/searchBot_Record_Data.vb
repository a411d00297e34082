' Lays out an XML summary of crawler activity for XmlSerializer, with one level per bot and one
' level below it per visit. SearchBot_Record_Data is the root element, carrying a Version
' attribute and a flat run of Searchbot_Record elements. Each
' SearchBot_Record_DataSearchbot_Record names a bot with its name-version, version and help URL, a
' total count and a frequency, and nests its visits as repeated Bot_VisitData elements. Each visit
' records a landing page, raw data, source IP address, date, time of day and page count.
' structure_CrawlerStatisitcs has the same shape but holds counts as Integer.
Namespace AlmeLia
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class SearchBot_Record_Data
    
    ''' <summary>
    ''' The element name here is Searchbot_Record with a lowercase b. XML names are case-sensitive,
    ''' so SearchBot_Record elements count as unknown and do not fill this array.
    ''' </summary>
    Private searchbot_RecordField() As SearchBot_Record_DataSearchbot_Record
    
    Private versionField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Searchbot_Record")>  _
    Public Property Searchbot_Record() As SearchBot_Record_DataSearchbot_Record()
        Get
            Return Me.searchbot_RecordField
        End Get
        Set
            Me.searchbot_RecordField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            ' A Nothing Version leaves the attribute off the root element.
            Me.versionField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class SearchBot_Record_DataSearchbot_Record
    
    Private bot_NameField As String
    
    Private bot_NameVersionField As String
    
    Private bot_VersionField As String
    
    Private bot_HelpUrlField As String
    
    ''' <summary>
    ''' Text typed as xsd:integer rather than an Integer, so it is stored exactly as written and
    ''' must be parsed before sums or ordering. As strings, "10" sorts before "9".
    ''' </summary>
    Private totalCountField As String
    
    ''' <summary>
    ''' Free text that nothing in these classes ties to TotalCount.
    ''' </summary>
    Private frequencyField As String
    
    ''' <summary>
    ''' Each bot record owns its visit array. Its items are written as repeated Bot_VisitData
    ''' children of Searchbot_Record with no wrapper, and a Nothing array writes none.
    ''' </summary>
    Private bot_VisitDataField() As SearchBot_Record_DataSearchbot_RecordBot_VisitData
    
    '''<remarks/>
    Public Property Bot_Name() As String
        Get
            Return Me.bot_NameField
        End Get
        Set
            Me.bot_NameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bot_NameVersion() As String
        Get
            Return Me.bot_NameVersionField
        End Get
        Set
            Me.bot_NameVersionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bot_Version() As String
        Get
            Return Me.bot_VersionField
        End Get
        Set
            Me.bot_VersionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bot_HelpUrl() As String
        Get
            Return Me.bot_HelpUrlField
        End Get
        Set
            Me.bot_HelpUrlField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property TotalCount() As String
        Get
            Return Me.totalCountField
        End Get
        Set
            Me.totalCountField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Frequency() As String
        Get
            Return Me.frequencyField
        End Get
        Set
            Me.frequencyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Bot_VisitData")>  _
    Public Property Bot_VisitData() As SearchBot_Record_DataSearchbot_RecordBot_VisitData()
        Get
            Return Me.bot_VisitDataField
        End Get
        Set
            Me.bot_VisitDataField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class SearchBot_Record_DataSearchbot_RecordBot_VisitData
    
    Private landing_PageField As String
    
    Private rawDataField As String
    
    Private source_IPAddressField As String
    
    ''' <summary>
    ''' The visit date and time go out as separate xsd:date and xsd:time elements, so each field
    ''' carries only its own half of the moment.
    ''' </summary>
    Private visit_DateField As Date
    
    Private visit_TimeField As Date
    
    ''' <summary>
    ''' Uses the same text-for-integer storage as TotalCount, and nothing in these classes derives
    ''' TotalCount from the page counts.
    ''' </summary>
    Private pageCountField As String
    
    '''<remarks/>
    Public Property Landing_Page() As String
        Get
            Return Me.landing_PageField
        End Get
        Set
            Me.landing_PageField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property RawData() As String
        Get
            Return Me.rawDataField
        End Get
        Set
            Me.rawDataField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Source_IPAddress() As String
        Get
            Return Me.source_IPAddressField
        End Get
        Set
            Me.source_IPAddressField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property Visit_Date() As Date
        Get
            Return Me.visit_DateField
        End Get
        Set
            Me.visit_DateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="time")>  _
    Public Property Visit_Time() As Date
        Get
            Return Me.visit_TimeField
        End Get
        Set
            Me.visit_TimeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PageCount() As String
        Get
            Return Me.pageCountField
        End Get
        Set
            Me.pageCountField = value
        End Set
    End Property
End Class
End Namespace
