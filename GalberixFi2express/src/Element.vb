''' <summary>
''' Element
''' &lt;xs:complexType name="fi2element"&gt; 
''' </summary>
''' <remarks></remarks>
<Fi2Serializable("element")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Element
    Inherits NamedStandardBase


    Private fi2element_objectlinkField As ObjectLinkCollection

    Private fi2element_nameField As String

    Private fi2element_shapeField As ShapeCollection

    ''' <summary>
    ''' Runs the base constructor, then creates both collections so links and shapes can be added
    ''' straight away.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.fi2element_objectlinkField = New ObjectLinkCollection
        Me.fi2element_shapeField = New ShapeCollection
    End Sub

    ''' <summary>
    ''' Only the Fi2Collection attribute is given, with no XmlSerializer attribute, so XmlSerializer
    ''' falls back to element names taken from the property and item types.
    ''' </summary>
    <Fi2Collection("", "objectlink", 75)> _
    Public Property ObjectLinks() As ObjectLinkCollection
        Get
            Return Me.fi2element_objectlinkField
        End Get
        Set(ByVal value As ObjectLinkCollection)
            Me.fi2element_objectlinkField = value
        End Set
    End Property


    ''' <summary>
    ''' Shapes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Fi2Collection("", "shape", 120)> _
    Public Property Shapes() As ShapeCollection
        Get
            ' Shapes carries only a Fi2Collection attribute; its third argument is 120, against 75
            ' on ObjectLinks.
            Return Me.fi2element_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            Me.fi2element_shapeField = value
        End Set
    End Property

End Class

''' <summary>
''' Element collection for associating a collection of elements.
''' </summary>
''' <remarks></remarks>
Public Class ElementCollection
    Inherits Fi2ObjectCollection(Of Element)
   

End Class
