' Maps an XML document of agent records to objects for XmlSerializer. RampartData is the root
' element, holding repeated RampartRecord elements plus the Version and CreationDate attributes.
' CreationDateSpecified decides whether CreationDate is written, and reading sets it when the
' attribute is present. Each RampartDataRampartRecord carries an agent name, source IP address,
' country, type, notes, a date, a time of day, a count and a frequency as child elements. Any
' filtering or counting over the records happens in whatever code fills or reads them.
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

Namespace AlmeLia
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class RampartData
    
    ''' <summary>
    ''' Serialized as repeated RampartRecord elements directly under the root with no container
    ''' element. Adding a record means replacing the array with a longer one, because arrays do not
    ''' grow.
    ''' </summary>
    Private rampartRecordField() As RampartDataRampartRecord
    
    Private versionField As String
    
    ''' <summary>
    ''' Written as an xsd:date attribute, so any time of day on the value is dropped on write.
    ''' </summary>
    Private creationDateField As Date
    
    ''' <summary>
    ''' Follows the serializer's XxxSpecified convention for CreationDate. It starts False, so a
    ''' RampartData built in code writes no CreationDate until this is set True. After reading, it
    ''' is True only if the attribute was present, and otherwise CreationDate keeps the default Date
    ''' value.
    ''' </summary>
    Private creationDateFieldSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("RampartRecord")>  _
    Public Property RampartRecord() As RampartDataRampartRecord()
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
            ' XmlIgnore keeps the flag itself out of the XML, so it only steers whether
            ' CreationDate appears.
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
Public Class RampartDataRampartRecord
    
    Private agentNameField As String
    
    Private source_IPAddressField As String
    
    Private countryField As String
    
    Private typeField As String
    
    Private notesField As String
    
    ''' <summary>
    ''' Date and Time are kept apart: dateField goes out as xsd:date and timeField as xsd:time, so
    ''' each carries only its half of a moment.
    ''' </summary>
    Private dateField As Date
    
    Private timeField As Date
    
    ''' <summary>
    ''' Held as a String although the element is typed xsd:integer, so the text round-trips as
    ''' written and any arithmetic must parse it first. structure_Rampart_Report_AttackCount keeps
    ''' its count as an Integer, so values moving between the two are converted.
    ''' </summary>
    Private countField As String
    
    Private frequencyField As String
    
    '''<remarks/>
    Public Property AgentName() As String
        Get
            Return Me.agentNameField
        End Get
        Set
            Me.agentNameField = value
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
            ' Bracketed because Date is a Visual Basic keyword, and the element name stays Date.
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
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property Count() As String
        Get
            Return Me.countField
        End Get
        Set
            Me.countField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Frequency() As String
        Get
            Return Me.frequencyField
        End Get
        Set
            Me.frequencyField = value
        End Set
    End Property
End Class

End Namespace
