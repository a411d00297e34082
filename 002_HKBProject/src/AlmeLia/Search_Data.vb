' Defines the object shape of an XML file of search-bot requests for XmlSerializer. Search_Data is
' the root element, with Version and Creation_Date attributes and a flat run of SearchBot_Record
' elements. Creation_DateSpecified controls whether Creation_Date is written. Each
' Search_DataSearchBot_Record holds a name, a source IP address and a first-landing date, and
' nests its own run of Search_Page_Data elements, each pairing a search page with a date. The tree
' is therefore three levels deep: root, records, and the pages under each record.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization


'Search_Data.vb - xml data file for search engine requests
'Purpose: This data file is used to record search engine requests based on the search bot data.


Namespace AlmeLia
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class Search_Data
    
    ''' <summary>
    ''' Serialized as sibling SearchBot_Record elements directly under Search_Data. Adding a record
    ''' means building a longer array and assigning it here.
    ''' </summary>
    Private searchBot_RecordField() As Search_DataSearchBot_Record
    
    Private versionField As String
    
    ''' <summary>
    ''' Written as an xsd:date attribute, so only the calendar date survives a write.
    ''' </summary>
    Private creation_DateField As Date
    
    ''' <summary>
    ''' Paired with Creation_Date by name. While this is False, the Creation_Date attribute is
    ''' skipped on write, and reading sets it True only when the attribute appears.
    ''' </summary>
    Private creation_DateFieldSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("SearchBot_Record")>  _
    Public Property SearchBot_Record() As Search_DataSearchBot_Record()
        Get
            Return Me.searchBot_RecordField
        End Get
        Set
            Me.searchBot_RecordField = value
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
    Public Property Creation_Date() As Date
        Get
            Return Me.creation_DateField
        End Get
        Set
            Me.creation_DateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property Creation_DateSpecified() As Boolean
        Get
            Return Me.creation_DateFieldSpecified
        End Get
        Set
            Me.creation_DateFieldSpecified = value
        End Set
    End Property
End Class

    
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class Search_DataSearchBot_Record
    
    Private nameField As String
    
    Private source_IPAddressField As String
    
    ''' <summary>
    ''' Written as xsd:date, so the first landing is kept to the day, and a missing element on read
    ''' leaves the field at its default Date value.
    ''' </summary>
    Private first_LandingField As Date
    
    ''' <summary>
    ''' Each record owns its own array. Its items are written as repeated Search_Page_Data children
    ''' of that SearchBot_Record with no wrapper, and a Nothing array writes none.
    ''' </summary>
    Private search_Page_DataField() As Search_DataSearchBot_RecordSearch_Page_Data
    
    '''<remarks/>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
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
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property First_Landing() As Date
        Get
            Return Me.first_LandingField
        End Get
        Set
            Me.first_LandingField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Search_Page_Data")>  _
    Public Property Search_Page_Data() As Search_DataSearchBot_RecordSearch_Page_Data()
        Get
            Return Me.search_Page_DataField
        End Get
        Set
            Me.search_Page_DataField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class Search_DataSearchBot_RecordSearch_Page_Data
    
    Private searchPageField As String
    
    ''' <summary>
    ''' Only the date is written, so two entries for the same page on the same day serialize
    ''' identically.
    ''' </summary>
    Private dateField As Date
    
    '''<remarks/>
    Public Property SearchPage() As String
        Get
            Return Me.searchPageField
        End Get
        Set
            Me.searchPageField = value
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
End Class

End Namespace
