Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class BrowserJournel

        Private browserJournelRecordField() As BrowserJournelBrowserJournelRecord

        Private versionField As String

        Private creationDateField As Date

        Private creationDateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("BrowserJournelRecord")> _
        Public Property BrowserJournelRecord() As BrowserJournelBrowserJournelRecord()
            Get
                Return Me.browserJournelRecordField
            End Get
            Set(ByVal value As BrowserJournelBrowserJournelRecord())
                Me.browserJournelRecordField = value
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
    Partial Public Class BrowserJournelBrowserJournelRecord

        Private browserField As String

        Private landingPageField As String

        Private dateField As Date

        Private timeField As Date

        Private source_IPAddressField As String

        '''<remarks/>
        Public Property Browser() As String
            Get
                Return Me.browserField
            End Get
            Set(ByVal value As String)
                Me.browserField = value
            End Set
        End Property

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
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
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
