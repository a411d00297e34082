Namespace HKB_Project.HKB
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
    Partial Public Class credentials

        Private registered_usersField() As credentialsRegistered_users

        Private versionField As String

        Private creationDateField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("registered_users")> _
        Public Property registered_users() As credentialsRegistered_users()
            Get
                Return Me.registered_usersField
            End Get
            Set(ByVal value As credentialsRegistered_users())
                Me.registered_usersField = value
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
    Partial Public Class credentialsRegistered_users

        Private codeField As String

        Private tokenField As String

        Private slevelField As Integer

        Private enabledField As Boolean

        Private odateField As Date

        '''<remarks/>
        Public Property code() As String
            Get
                Return Me.codeField
            End Get
            Set(ByVal value As String)
                Me.codeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set(ByVal value As String)
                Me.tokenField = value
            End Set
        End Property

        '''<remarks/>
        Public Property slevel() As Integer
            Get
                Return Me.slevelField
            End Get
            Set(ByVal value As Integer)
                Me.slevelField = value
            End Set
        End Property

        '''<remarks/>
        Public Property enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set(ByVal value As Boolean)
                Me.enabledField = value
            End Set
        End Property

        '''<remarks/>
        Public Property odate() As Date
            Get
                Return Me.odateField
            End Get
            Set(ByVal value As Date)
                Me.odateField = value
            End Set
        End Property
    End Class

End Namespace
