' Describes a journal of individual search-bot visits as XML for XmlSerializer. SearchBot_Journel
' is the root element, named after the class, with a Version attribute and a flat sequence of
' SearchBot_Record elements. Each SearchBot_JournelSearchBot_Record holds the bot's name,
' name-version, version and help URL, the visit date and time of day, the landing page, raw data
' and source IP address. It also carries its own Creation_Date attribute, whose presence is
' governed by Creation_DateSpecified. Unlike Search_Data, nothing is nested below a record.
Namespace AlmeLia
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class SearchBot_Journel
    
    ''' <summary>
    ''' Uses the same SearchBot_Record element name as Search_Data, but the root element names
    ''' differ. An XmlSerializer built for one root type therefore rejects a file written from the
    ''' other.
    ''' </summary>
    Private searchBot_RecordField() As SearchBot_JournelSearchBot_Record
    
    Private versionField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("SearchBot_Record")>  _
    Public Property SearchBot_Record() As SearchBot_JournelSearchBot_Record()
        Get
            Return Me.searchBot_RecordField
        End Get
        Set
            Me.searchBot_RecordField = value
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
Public Class SearchBot_JournelSearchBot_Record
    
    Private bot_NameField As String
    
    Private bot_Name_VersionField As String
    
    Private bot_VersionField As String
    
    Private bot_Help_UrlField As String
    
    ''' <summary>
    ''' Visit date and visit time are written as xsd:date and xsd:time, so one visit's moment is
    ''' split across two elements.
    ''' </summary>
    Private visit_DateField As Date
    
    Private visit_TimeField As Date
    
    Private landing_PageField As String
    
    ''' <summary>
    ''' Free text stored verbatim, with the serializer escaping markup characters such as &lt; and
    ''' &amp; on write and restoring them on read.
    ''' </summary>
    Private rawDataField As String
    
    Private source_IPAddressField As String
    
    ''' <summary>
    ''' Unlike in the other files, Creation_Date here is an attribute on each SearchBot_Record
    ''' element rather than on the root, and only its date part is written.
    ''' </summary>
    Private creation_DateField As Date
    
    ''' <summary>
    ''' Starts False for every new record, so records built in code carry no Creation_Date attribute
    ''' until this is set. Reading sets it True only for records that had the attribute.
    ''' </summary>
    Private creation_DateFieldSpecified As Boolean
    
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
    Public Property Bot_Name_Version() As String
        Get
            Return Me.bot_Name_VersionField
        End Get
        Set
            Me.bot_Name_VersionField = value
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
    Public Property Bot_Help_Url() As String
        Get
            Return Me.bot_Help_UrlField
        End Get
        Set
            Me.bot_Help_UrlField = value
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
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
    Public Property Creation_Date() As Date
        Get
            Return Me.creation_DateField
        End Get
        Set
            Me.creation_DateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property Creation_DateSpecified() As Boolean
        Get
            Return Me.creation_DateFieldSpecified
        End Get
        Set
            Me.creation_DateFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
