''' <summary>
''' Element component
''' &lt;xs:complexType name="fi2elementcomp"&gt; 
''' </summary>
''' <remarks></remarks>
<Fi2Serializable("elementcomp")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ElementComponent
    Inherits NamedAndDescribedStandardBase


    Private fi2elementcomp_construnitField As String

    ''' <summary>
    ''' A collection of plain strings rather than typed objects; each entry is written as its own
    ''' fi2elementcomp_material element.
    ''' </summary>
    Private fi2elementcomp_materialField As Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Height, Width, Length, Volume and Quantity are UnitValue objects that are not created in
    ''' New, so each reads as Nothing until assigned.
    ''' </summary>
    Private fi2elementcomp_heightField As UnitValue

    Private fi2elementcomp_widthField As UnitValue

    Private fi2elementcomp_lengthField As UnitValue

    Private fi2elementcomp_areaField As AreaCollection

    ''' <summary>
    ''' The field is spelled volyme while the property and XML element use volume. Renaming the
    ''' field leaves the output unchanged, but editing the attribute string changes it.
    ''' </summary>
    Private fi2elementcomp_volymeField As UnitValue

    ''' <summary>
    ''' The field and XML element use objekt while the Fi2Collection item name is objectlink, so the
    ''' two writers emit differently spelled names for the same links.
    ''' </summary>
    Private fi2elementcomp_objektlinkField As ObjectLinkCollection

    Private fi2elementcomp_quantityField As UnitValue

    Private fi2elementcomp_shapeField As ShapeCollection

    Private fi2elementcomp_manufacturerField As String

    ''' <summary>
    ''' New
    ''' </summary>
    ''' <remarks>Initializes the collection</remarks>
    Public Sub New()

        ' Creates all four collections so each can be appended to directly; the base constructor
        ' is called implicitly, because none is written.
        Me.fi2elementcomp_materialField = New System.Collections.ObjectModel.Collection(Of String)
        Me.fi2elementcomp_areaField = New AreaCollection
        Me.fi2elementcomp_objektlinkField = New ObjectLinkCollection
        Me.fi2elementcomp_shapeField = New ShapeCollection

    End Sub


    ''' <summary>
    ''' ConstructionUnit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_construnit", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100), _
     Fi2Element("construnit", 100)> _
     Public Property ConstructionUnit() As String
        Get
            ' Every member here sets an Order, from 100 to 200 in steps of 10, and XmlSerializer
            ' writes elements in ascending Order. It rejects a type where only some element
            ' members carry Order, so any new property needs one too, for example 210 to follow
            ' Manufacturer.
            Return Me.fi2elementcomp_construnitField
        End Get
        Set(ByVal value As String)
            Me.fi2elementcomp_construnitField = value
        End Set
    End Property


    ''' <summary>
    ''' Involded materials, string
    ''' <remarks></remarks>
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_material", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110), _
    Fi2Collection("", "material")> _
    Public Property Materials() As System.Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2elementcomp_materialField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
            ' Assigning Nothing replaces the list made in New and leaves no list to add materials
            ' to.
            Me.fi2elementcomp_materialField = value
        End Set
    End Property


    ''' <summary>
    ''' Height
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_height", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120), _
     Fi2Element("height")> _
     Public Property Height() As UnitValue
        Get
            Return Me.fi2elementcomp_heightField
        End Get
        Set(ByVal value As UnitValue)
            Me.fi2elementcomp_heightField = value
        End Set
    End Property

    ''' <summary>
    ''' Width
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_width", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130), _
     Fi2Element("width")> _
    Public Property Width() As UnitValue
        Get
            Return Me.fi2elementcomp_widthField
        End Get
        Set(ByVal value As UnitValue)
            Me.fi2elementcomp_widthField = value
        End Set
    End Property


    ''' <summary>
    ''' Length
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_length", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140), _
     Fi2Element("length")> _
    Public Property Length() As UnitValue
        Get
            Return Me.fi2elementcomp_lengthField
        End Get
        Set(ByVal value As UnitValue)
            Me.fi2elementcomp_lengthField = value
        End Set
    End Property

    ''' <summary>
    ''' Areas
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150), _
     Fi2Collection("", "area")> _
    Public Property Areas() As AreaCollection
        Get
            ' Each area is written as a separate fi2elementcomp_area element at Order 150, with no
            ' wrapper.
            Return Me.fi2elementcomp_areaField
        End Get
        Set(ByVal value As AreaCollection)
            Me.fi2elementcomp_areaField = value
        End Set
    End Property


    ''' <summary>
    ''' Volume
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_volume", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160), _
     Fi2Element("volume")> _
    Public Property Volume() As UnitValue
        Get
            Return Me.fi2elementcomp_volymeField
        End Get
        Set(ByVal value As UnitValue)
            Me.fi2elementcomp_volymeField = value
        End Set
    End Property

    ''' <summary>
    ''' ObjektLinks
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_objektlink", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170), _
     Fi2Collection("", "objectlink")> _
    Public Property ObjektLinks() As ObjectLinkCollection
        Get
            Return Me.fi2elementcomp_objektlinkField
        End Get
        Set(ByVal value As ObjectLinkCollection)
            Me.fi2elementcomp_objektlinkField = value
        End Set
    End Property

    ''' <summary>
    ''' Quantity
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_quantity", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=180), _
     Fi2Element("quantity")> _
    Public Property Quantity() As UnitValue
        Get
            Return Me.fi2elementcomp_quantityField
        End Get
        Set(ByVal value As UnitValue)
            Me.fi2elementcomp_quantityField = value
        End Set
    End Property

    ''' <summary>
    ''' Shapes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=190), _
     Fi2Collection("", "shape")> _
    Public Property Shapes() As ShapeCollection
        Get
            ' Each shape becomes its own fi2elementcomp_shape element at Order 190; the collection
            ' comes from New unless it is replaced.
            Return Me.fi2elementcomp_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            Me.fi2elementcomp_shapeField = value
        End Set
    End Property

    ''' <summary>
    ''' Manufaturer
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_manufacturer", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=200), _
     Fi2Element("manufacturer")> _
    Public Property Manufacturer() As String
        Get
            ' Manufacturer is the last element at Order 200, so a member meant to follow it needs
            ' a higher Order value.
            Return Me.fi2elementcomp_manufacturerField
        End Get
        Set(ByVal value As String)
            Me.fi2elementcomp_manufacturerField = value
        End Set
    End Property

End Class

''' <summary>
''' Element component collection
''' </summary>
''' <remarks>Allows associating collection of Element components</remarks>
Public Class ElementComponentCollection
    Inherits Fi2ObjectCollection(Of ElementComponent)
   

End Class
