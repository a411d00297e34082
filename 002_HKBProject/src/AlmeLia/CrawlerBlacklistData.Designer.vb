Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class CrawlerBlacklistData

        Private crawlerBlacklistRecordField() As CrawlerBlacklistDataCrawlerBlacklistRecord

        Private versionField As String

        Private creationDateField As Date

        Private creationDateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("CrawlerBlacklistRecord")> _
        Public Property CrawlerBlacklistRecord() As CrawlerBlacklistDataCrawlerBlacklistRecord()
            Get
                Return Me.crawlerBlacklistRecordField
            End Get
            Set(ByVal value As CrawlerBlacklistDataCrawlerBlacklistRecord())
                Me.crawlerBlacklistRecordField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(ByVal value As String)
                Me.versionField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")> _
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set(ByVal value As Date)
                Me.creationDateField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CreationDateSpecified() As Boolean
            Get
                Return Me.creationDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.creationDateFieldSpecified = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Partial Public Class CrawlerBlacklistDataCrawlerBlacklistRecord

        Private agentNameField As String

        Private source_IPAddressField As String

        Private countryField As String

        Private typeField As String

        Private notesField As String

        '''<remarks/>
        Public Property AgentName() As String
            Get
                Return Me.agentNameField
            End Get
            Set(ByVal value As String)
                Me.agentNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Source_IPAddress() As String
            Get
                Return Me.source_IPAddressField
            End Get
            Set(ByVal value As String)
                Me.source_IPAddressField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Country() As String
            Get
                Return Me.countryField
            End Get
            Set(ByVal value As String)
                Me.countryField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As String)
                Me.typeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Notes() As String
            Get
                Return Me.notesField
            End Get
            Set(ByVal value As String)
                Me.notesField = value
            End Set
        End Property
    End Class


End Namespace
