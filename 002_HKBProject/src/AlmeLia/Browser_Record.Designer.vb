Namespace AlmeLia
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class Browser_Record

        Private browser_Record_DataField() As Browser_RecordBrowser_Record_Data

        Private versionField As String

        Private creationDateField As Date

        Private creationDateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Browser_Record_Data")> _
        Public Property Browser_Record_Data() As Browser_RecordBrowser_Record_Data()
            Get
                Return Me.browser_Record_DataField
            End Get
            Set(ByVal value As Browser_RecordBrowser_Record_Data())
                Me.browser_Record_DataField = value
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
    Partial Public Class Browser_RecordBrowser_Record_Data

        Private session_IDField As String

        Private session_DateField As String

        Private session_TimeField As String

        Private session_TotalCountField As String

        Private browser_VisitDataField() As Browser_RecordBrowser_Record_DataBrowser_VisitData

        '''<remarks/>
        Public Property Session_ID() As String
            Get
                Return Me.session_IDField
            End Get
            Set(ByVal value As String)
                Me.session_IDField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Session_Date() As String
            Get
                Return Me.session_DateField
            End Get
            Set(ByVal value As String)
                Me.session_DateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Session_Time() As String
            Get
                Return Me.session_TimeField
            End Get
            Set(ByVal value As String)
                Me.session_TimeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property Session_TotalCount() As String
            Get
                Return Me.session_TotalCountField
            End Get
            Set(ByVal value As String)
                Me.session_TotalCountField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Browser_VisitData")> _
        Public Property Browser_VisitData() As Browser_RecordBrowser_Record_DataBrowser_VisitData()
            Get
                Return Me.browser_VisitDataField
            End Get
            Set(ByVal value As Browser_RecordBrowser_Record_DataBrowser_VisitData())
                Me.browser_VisitDataField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Partial Public Class Browser_RecordBrowser_Record_DataBrowser_VisitData

        Private browser_AgentField As String

        Private landing_PageField As String

        Private source_IPAddressField As String

        Private visit_DateField As Date

        Private visit_TimeField As Date

        Private visit_CounterField As String

        '''<remarks/>
        Public Property Browser_Agent() As String
            Get
                Return Me.browser_AgentField
            End Get
            Set(ByVal value As String)
                Me.browser_AgentField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Landing_Page() As String
            Get
                Return Me.landing_PageField
            End Get
            Set(ByVal value As String)
                Me.landing_PageField = value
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
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property Visit_Date() As Date
            Get
                Return Me.visit_DateField
            End Get
            Set(ByVal value As Date)
                Me.visit_DateField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time")> _
        Public Property Visit_Time() As Date
            Get
                Return Me.visit_TimeField
            End Get
            Set(ByVal value As Date)
                Me.visit_TimeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property Visit_Counter() As String
            Get
                Return Me.visit_CounterField
            End Get
            Set(ByVal value As String)
                Me.visit_CounterField = value
            End Set
        End Property
    End Class


End Namespace
