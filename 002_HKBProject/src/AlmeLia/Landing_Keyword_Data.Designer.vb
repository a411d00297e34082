Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class Landing_Keyword_Data

        Private landing_RecordField() As Landing_Keyword_DataLanding_Record

        Private fileVersionField As String

        Private creationDateField As Date

        Private versionField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Landing_Record")> _
        Public Property Landing_Record() As Landing_Keyword_DataLanding_Record()
            Get
                Return Me.landing_RecordField
            End Get
            Set(ByVal value As Landing_Keyword_DataLanding_Record())
                Me.landing_RecordField = value
            End Set
        End Property

        '''<remarks/>
        Public Property FileVersion() As String
            Get
                Return Me.fileVersionField
            End Get
            Set(ByVal value As String)
                Me.fileVersionField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set(ByVal value As Date)
                Me.creationDateField = value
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
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Partial Public Class Landing_Keyword_DataLanding_Record

        Private landingPageField As String

        Private searchEngineField As String

        Private firstLandingField As Date

        Private rawDataField As String

        Private frequencyField As String

        Private keyword_RecordField() As Landing_Keyword_DataLanding_RecordKeyword_Record

        '''<remarks/>
        Public Property LandingPage() As String
            Get
                Return Me.landingPageField
            End Get
            Set(ByVal value As String)
                Me.landingPageField = value
            End Set
        End Property

        '''<remarks/>
        Public Property SearchEngine() As String
            Get
                Return Me.searchEngineField
            End Get
            Set(ByVal value As String)
                Me.searchEngineField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FirstLanding() As Date
            Get
                Return Me.firstLandingField
            End Get
            Set(ByVal value As Date)
                Me.firstLandingField = value
            End Set
        End Property

        '''<remarks/>
        Public Property RawData() As String
            Get
                Return Me.rawDataField
            End Get
            Set(ByVal value As String)
                Me.rawDataField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Frequency() As String
            Get
                Return Me.frequencyField
            End Get
            Set(ByVal value As String)
                Me.frequencyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Keyword_Record")> _
        Public Property Keyword_Record() As Landing_Keyword_DataLanding_RecordKeyword_Record()
            Get
                Return Me.keyword_RecordField
            End Get
            Set(ByVal value As Landing_Keyword_DataLanding_RecordKeyword_Record())
                Me.keyword_RecordField = value
            End Set
        End Property
    End Class

End Namespace
