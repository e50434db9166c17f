''' <summary>
''' Names the Fi2 element prefix of a class: fi2 &amp; Name, or Name itself when it starts with
''' fi2. Member elements are named prefix_name.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=True, AllowMultiple:=False)> _
Public Class Fi2SerializableAttribute
    Inherits Attribute

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String
End Class

''' <summary>
''' Base of the Fi2 member attributes.
''' </summary>
<AttributeUsage(AttributeTargets.Property, Inherited:=True, AllowMultiple:=False)> _
Public MustInherit Class Fi2GeneralAttribute
    Inherits Attribute

    Protected Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String
End Class

''' <summary>
''' Base of the members written as element content. Members are written by Order, base class
''' first; a member without an order number follows the member declared before it.
''' </summary>
Public MustInherit Class Fi2ContentAttribute
    Inherits Fi2GeneralAttribute

    Protected Sub New(ByVal name As String, ByVal order As Integer)
        MyBase.New(name)
        Me.Order = order
    End Sub

    Public ReadOnly Property Order As Integer
End Class

''' <summary>
''' A child element prefix_name; an empty name means the bare prefix.
''' </summary>
Public Class Fi2ElementAttribute
    Inherits Fi2ContentAttribute

    Public Sub New(ByVal name As String, Optional ByVal order As Integer = 0)
        MyBase.New(name, order)
    End Sub
End Class

''' <summary>
''' A collection written as item elements inside a prefix_wrapper element, or repeated without a
''' wrapper when wrapper is empty. Names that start with fi2 are used as they are.
''' </summary>
Public Class Fi2CollectionAttribute
    Inherits Fi2ContentAttribute

    Public Sub New(ByVal wrapper As String, ByVal item As String, Optional ByVal order As Integer = 0)
        MyBase.New(wrapper, order)
        Me.Item = item
    End Sub

    Public ReadOnly Property Wrapper As String
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Item As String
End Class

''' <summary>
''' The text content of the element.
''' </summary>
Public Class Fi2TextAttribute
    Inherits Fi2ContentAttribute

    Public Sub New()
        MyBase.New("", 0)
    End Sub
End Class

''' <summary>
''' An XML attribute of the element.
''' </summary>
Public Class Fi2AttributeAttribute
    Inherits Fi2GeneralAttribute

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
End Class
