' Defines the object shape of a landing-record XML file, which XmlSerializer reads and writes.
' LandingRecordData is the root element, named after the class and in no namespace. Version is an
' attribute on that root, and the LandingRecord array becomes sibling LandingRecord elements
' directly beneath it. Each LandingRecordDataLandingRecord carries one landing's page, search
' engine, keyword text, date, time of day, count and index as child elements. The classes only
' store values, so ordering and duplicates are left to whoever fills the array.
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
Public Class LandingRecordData
    
    ''' <summary>
    ''' The XmlElement attribute on LandingRecord flattens this array into repeated LandingRecord
    ''' elements with no wrapping container, and a Nothing array writes no LandingRecord elements at
    ''' all.
    ''' </summary>
    Private landingRecordField() As LandingRecordDataLandingRecord
    
    ''' <summary>
    ''' Written as the Version attribute of the root element, and left out of the XML entirely while
    ''' it is Nothing.
    ''' </summary>
    Private versionField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("LandingRecord")>  _
    Public Property LandingRecord() As LandingRecordDataLandingRecord()
        Get
            Return Me.landingRecordField
        End Get
        Set
            Me.landingRecordField = value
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
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class LandingRecordDataLandingRecord
    
    Private landingPageField As String
    
    Private searchEngineField As String
    
    Private keyword_StringField As String
    
    ''' <summary>
    ''' Date and time of day sit in two separate Date fields. The DataType settings write only the
    ''' calendar date from dateField and only the time of day from timeField, so a caller wanting
    ''' one moment must combine both.
    ''' </summary>
    Private dateField As Date
    
    Private timeField As Date
    
    ''' <summary>
    ''' Integer is a value type, so the Count element is always written, and a record read without
    ''' it keeps 0.
    ''' </summary>
    Private countField As Integer
    
    Private indexField As Integer
    
    '''<remarks/>
    Public Property LandingPage() As String
        Get
            Return Me.landingPageField
        End Get
        Set
            Me.landingPageField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SearchEngine() As String
        Get
            Return Me.searchEngineField
        End Get
        Set
            Me.searchEngineField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Keyword_String() As String
        Get
            Return Me.keyword_StringField
        End Get
        Set
            Me.keyword_StringField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property [Date]() As Date
        Get
            ' The name is bracketed because Date is a Visual Basic keyword, and the XML element is
            ' still named Date.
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
    Public Property Count() As Integer
        Get
            Return Me.countField
        End Get
        Set
            Me.countField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
        End Set
    End Property
End Class

End Namespace
