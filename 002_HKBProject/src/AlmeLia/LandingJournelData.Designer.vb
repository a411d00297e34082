Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class LandingJournelData

        Private landingJournelField() As LandingJournelDataLandingJournel

        Private versionField As String

        Private createDateField As Date

        Private createDateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("LandingJournel")> _
        Public Property LandingJournel() As LandingJournelDataLandingJournel()
            Get
                Return Me.landingJournelField
            End Get
            Set(ByVal value As LandingJournelDataLandingJournel())
                Me.landingJournelField = value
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
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property CreateDate() As Date
            Get
                Return Me.createDateField
            End Get
            Set(ByVal value As Date)
                Me.createDateField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CreateDateSpecified() As Boolean
            Get
                Return Me.createDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.createDateFieldSpecified = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Partial Public Class LandingJournelDataLandingJournel

        Private landingPageField As String

        Private searchEngineField As String

        Private keyword_StringField As String

        Private raw_DataField As String

        Private dateField As Date

        Private timeField As Date

        Private countField As Integer

        Private indexField As Integer

        Private source_IPAddressField As String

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
        Public Property Keyword_String() As String
            Get
                Return Me.keyword_StringField
            End Get
            Set(ByVal value As String)
                Me.keyword_StringField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Raw_Data() As String
            Get
                Return Me.raw_DataField
            End Get
            Set(ByVal value As String)
                Me.raw_DataField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set(ByVal value As Date)
                Me.dateField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time")> _
        Public Property Time() As Date
            Get
                Return Me.timeField
            End Get
            Set(ByVal value As Date)
                Me.timeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Count() As Integer
            Get
                Return Me.countField
            End Get
            Set(ByVal value As Integer)
                Me.countField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Index() As Integer
            Get
                Return Me.indexField
            End Get
            Set(ByVal value As Integer)
                Me.indexField = value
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
    End Class

End Namespace
