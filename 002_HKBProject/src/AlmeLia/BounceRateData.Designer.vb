Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class BounceRateData

        Private bounceRateRecordField() As BounceRateDataBounceRateRecord

        Private versionField As String

        Private creationDateField As Date

        Private creationDateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("BounceRateRecord")> _
        Public Property BounceRateRecord() As BounceRateDataBounceRateRecord()
            Get
                Return Me.bounceRateRecordField
            End Get
            Set(ByVal value As BounceRateDataBounceRateRecord())
                Me.bounceRateRecordField = value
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
    Partial Public Class BounceRateDataBounceRateRecord

        Private landingPageField As String

        Private searchEngineField As String

        Private landingCountField As String

        Private bounceCountField As String

        Private pageViewsField As String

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
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property LandingCount() As String
            Get
                Return Me.landingCountField
            End Get
            Set(ByVal value As String)
                Me.landingCountField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property BounceCount() As String
            Get
                Return Me.bounceCountField
            End Get
            Set(ByVal value As String)
                Me.bounceCountField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property PageViews() As String
            Get
                Return Me.pageViewsField
            End Get
            Set(ByVal value As String)
                Me.pageViewsField = value
            End Set
        End Property
    End Class


End Namespace
