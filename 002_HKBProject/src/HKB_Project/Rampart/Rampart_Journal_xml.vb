Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Namespace HKB_Project.Rampart
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class RampartJournal
    
    ''' <summary>
    ''' Declared in AlmeLia.Rampart, not AlmeLia like RampartData, so code in AlmeLia must refer
    ''' to it as Rampart.RampartJournal. The root element is named RampartJournal.
    ''' </summary>
    Private rampartRecordField() As RampartJournalRampartRecord
    
    ''' <summary>
    ''' Omitted from the root element while it is Nothing.
    ''' </summary>
    Private versionField As String
    
    ''' <summary>
    ''' Written as an xsd:date attribute, so only the calendar date is kept.
    ''' </summary>
    Private creationDateField As Date
    
    ''' <summary>
    ''' Defaults to False, so CreationDate stays out of the XML until this is set True.
    ''' Deserializing sets it True only when the attribute is present.
    ''' </summary>
    Private creationDateFieldSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("RampartRecord")>  _
    Public Property RampartRecord() As RampartJournalRampartRecord()
        Get
            Return Me.rampartRecordField
        End Get
        Set
            Me.rampartRecordField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
    Public Property CreationDate() As Date
        Get
            Return Me.creationDateField
        End Get
        Set
            Me.creationDateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property CreationDateSpecified() As Boolean
        Get
            Return Me.creationDateFieldSpecified
        End Get
        Set
            Me.creationDateFieldSpecified = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class RampartJournalRampartRecord
    
    Private agentNameField As String
    
    ''' <summary>
    ''' Stored and written as given. The serializer adds nothing beyond XML escaping, so any
    ''' encoding the name refers to is not done by these classes.
    ''' </summary>
    Private raw_Data_EncodedField As String
    
    Private source_IPAddressField As String
    
    Private countryField As String
    
    Private typeField As String
    
    Private notesField As String
    
    ''' <summary>
    ''' [Date] and Time are split across xsd:date and xsd:time elements, so each keeps only its half
    ''' of the moment, and a missing element leaves the default Date value.
    ''' </summary>
    Private dateField As Date
    
    Private timeField As Date
    
    '''<remarks/>
    Public Property AgentName() As String
        Get
            Return Me.agentNameField
        End Get
        Set
            ' The property names here match RampartDataRampartRecord where both have them, so code
            ' moving values between the two classes copies them property by property.
            Me.agentNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Raw_Data_Encoded() As String
        Get
            Return Me.raw_Data_EncodedField
        End Get
        Set
            Me.raw_Data_EncodedField = value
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
    Public Property Country() As String
        Get
            Return Me.countryField
        End Get
        Set
            Me.countryField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Notes() As String
        Get
            Return Me.notesField
        End Get
        Set
            Me.notesField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property [Date]() As Date
        Get
            Return Me.dateField
        End Get
        Set
            Me.dateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="time")>  _
    Public Property Time() As Date
        Get
            Return Me.timeField
        End Get
        Set
            Me.timeField = value
        End Set
    End Property
End Class

End Namespace
