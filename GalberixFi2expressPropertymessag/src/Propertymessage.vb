' Defines the root element of a property message and the data it carries, so that it can be read
' from and written to XML with XmlSerializer. Propertymessage passes its schema location to
' Messagebase and holds one PropertymessageData. Its Load overloads call the base loader with this
' type and then cast the result. PropertymessageData holds three collections, each mapped to a
' named XML list: views, data and app areas.
Option Strict On
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports Galberix.Fi2express
Imports Galberix.Fi2express.View

<System.Xml.Serialization.XmlRoot(ElementName:="fi2propertymessage", Namespace:="http://www.fi2.se/schemas/1.3")> _
Public Class Propertymessage
    Inherits Messagebase


    ''' <summary>
    ''' The parameterless constructor uses the default 1.3 schema location. Both constructors create
    ''' an empty PropertymessageData, so Messagedata is not Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New()
        MyBase.New("http://www.fi2.se/schemas/1.3 http://www.fi2.se/schemas/1.3/fi2propertymessage.xsd")
        mMessageData = New PropertymessageData()
    End Sub
    ''' <summary>
    ''' Takes a different schema location string, which is handed unchanged to the base constructor.
    ''' </summary>
    Public Sub New(ByVal schemaLocation As String)
        MyBase.New(schemaLocation)
        mMessageData = New PropertymessageData()
    End Sub
    Private mMessageData As PropertymessageData
    ''' <summary>
    ''' Maps to the fi2messagedata child element. The setter also accepts Nothing.
    ''' </summary>
    <XmlElement("fi2messagedata")> _
    Public Property Messagedata() As PropertymessageData
        Get
            Return mMessageData
        End Get
        Set(ByVal value As PropertymessageData)
            mMessageData = value
        End Set
    End Property
    ''' <summary>
    ''' Passes GetType(Propertymessage) so the base loader reads the file as this type. CType throws
    ''' InvalidCastException if a different type comes back, and passes Nothing through unchanged.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal filename As String) As Propertymessage
        Return CType(Messagebase.Load(filename, GetType(Propertymessage)), Propertymessage)
    End Function
    ''' <summary>
    ''' Works like the file overload but reads from a stream the caller supplies.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal inStream As Stream) As Propertymessage
        Return CType(Messagebase.Load(inStream, GetType(Propertymessage)), Propertymessage)
    End Function

End Class

''' <summary>
''' The anonymous XML type means the data has no named schema type of its own. It is used only as
''' the content of fi2messagedata.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class PropertymessageData
    ''' <summary>
    ''' All three collections start empty, so callers can add items without first checking for
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        Me.fi2datalistField = New DataList
        Me.fi2apparealistField = New AppareaItemCollection
        Me.mViewList = New ViewCollection
    End Sub

    Private mViewList As ViewCollection
    ''' <summary>
    ''' Each view class is written under its own element name inside fi2viewlist. On reading, the
    ''' element name chooses the class: for example, a fi2propertyview_flat element becomes a
    ''' PropertyViewFlat. XmlSerializer cannot serialize a view type that is not listed here.
    ''' IsNullable:=False means Nothing entries are not written as nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_003", GetType(PropertyView003), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_015", GetType(PropertyView015), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_014", GetType(PropertyView014), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_013", GetType(PropertyView013), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_012", GetType(PropertyView012), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_011", GetType(PropertyView011), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_009", GetType(PropertyView009), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_008", GetType(PropertyView008), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_016", GetType(PropertyView016), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_006", GetType(PropertyView006), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_005", GetType(PropertyView005), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_004", GetType(PropertyView004), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_002", GetType(PropertyView002), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_flat", GetType(PropertyViewFlat), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_007", GetType(PropertyView007), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_001", GetType(PropertyView001), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyview_custom", GetType(PropertyViewCustom), IsNullable:=False), _
    System.Xml.Serialization.XmlArray("fi2viewlist")> _
    Public Property ViewList() As ViewCollection
        Get
            Return Me.mViewList
        End Get
        Set(ByVal value As ViewCollection)
            Me.mViewList = value
        End Set
    End Property

    Private fi2datalistField As DataList
    ''' <summary>
    ''' A single fi2datalist element, not a wrapped array.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2datalist")> _
    Public Property DataList() As DataList
        Get
            Return Me.fi2datalistField
        End Get
        Set(ByVal value As DataList)
            Me.fi2datalistField = value
        End Set
    End Property

    Private fi2apparealistField As AppareaItemCollection
    ''' <summary>
    ''' Each item is written as fi2appareaitem inside the fi2apparealist wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2appareaitem", IsNullable:=False), _
    System.Xml.Serialization.XmlArrayAttribute("fi2apparealist")> _
    Public Property AppareaList() As AppareaItemCollection
        Get
            Return Me.fi2apparealistField
        End Get
        Set(ByVal value As AppareaItemCollection)
            Me.fi2apparealistField = value
        End Set
    End Property

End Class
