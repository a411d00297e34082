Namespace AlmeLia
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class HKB_PayPerClick

        Private payPerClick_RecordField() As HKB_PayPerClickPayPerClick_Record

        Private versionField As String

        Private creationDateField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PayPerClick_Record")> _
        Public Property PayPerClick_Record() As HKB_PayPerClickPayPerClick_Record()
            Get
                Return Me.payPerClick_RecordField
            End Get
            Set(ByVal value As HKB_PayPerClickPayPerClick_Record())
                Me.payPerClick_RecordField = value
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
        Public Property CreationDate() As String
            Get
                Return Me.creationDateField
            End Get
            Set(ByVal value As String)
                Me.creationDateField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Partial Public Class HKB_PayPerClickPayPerClick_Record

        Private searchEngineField As String

        Private campaignField As String

        Private uRL_ReferrerField As String

        Private landingPageField As String

        Private dateLandedField As Date

        Private timeLandedField As Date

        Private iPAddressField As String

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
        Public Property Campaign() As String
            Get
                Return Me.campaignField
            End Get
            Set(ByVal value As String)
                Me.campaignField = value
            End Set
        End Property

        '''<remarks/>
        Public Property URL_Referrer() As String
            Get
                Return Me.uRL_ReferrerField
            End Get
            Set(ByVal value As String)
                Me.uRL_ReferrerField = value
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
        Public Property DateLanded() As Date
            Get
                Return Me.dateLandedField
            End Get
            Set(ByVal value As Date)
                Me.dateLandedField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time")> _
        Public Property TimeLanded() As Date
            Get
                Return Me.timeLandedField
            End Get
            Set(ByVal value As Date)
                Me.timeLandedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property IPAddress() As String
            Get
                Return Me.iPAddressField
            End Get
            Set(ByVal value As String)
                Me.iPAddressField = value
            End Set
        End Property
    End Class


End Namespace
