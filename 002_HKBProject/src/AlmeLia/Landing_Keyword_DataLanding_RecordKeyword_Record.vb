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
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class Landing_Keyword_DataLanding_RecordKeyword_Record
    
    ''' <summary>
    ''' No XmlRoot attribute, unlike the file-level classes. Count is a plain Integer, so a missing
    ''' element reads as 0.
    ''' </summary>
    Private keywordField As String
    
    ''' <summary>
    ''' With no CountSpecified companion, the serializer always writes a Count element, so a zero
    ''' count appears as 0 instead of being left out.
    ''' </summary>
    Private countField As Integer
    
    ''' <summary>
    ''' A Nothing value writes no element, and reading a record without that element leaves it
    ''' Nothing.
    ''' </summary>
    Private searchEngineField As String
    
    ''' <summary>
    ''' Held as element text, so the serializer escapes markup characters on write and restores them
    ''' on read.
    ''' </summary>
    Private rawDataField As String
    
    ''' <summary>
    ''' Always written, like Count; when reading, the xs:date text becomes a Date at midnight.
    ''' </summary>
    Private dateLandedField As Date
    
    '''<remarks/>
    Public Property Keyword() As String
        Get
            Return Me.keywordField
        End Get
        Set
            Me.keywordField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Count() As Integer
        Get
            Return Me.countField
        End Get
        Set
            ' Any Integer is accepted, including negative values; nothing here checks the range.
            Me.countField = value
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
    Public Property RawData() As String
        Get
            Return Me.rawDataField
        End Get
        Set
            Me.rawDataField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property DateLanded() As Date
        Get
            ' Only the calendar date is written, and an unset value goes out as 0001-01-01.
            Return Me.dateLandedField
        End Get
        Set
            ' A time part set here stays in memory but is dropped on write, so a round trip
            ' returns midnight of the same day.
            Me.dateLandedField = value
        End Set
    End Property
End Class
End Namespace
