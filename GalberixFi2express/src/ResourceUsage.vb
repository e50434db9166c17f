' Pairs one Resource with a quantity of it, tagged for both the Fi2 serializer and XmlSerializer.
' ResourceUsageCollection holds these pairs for recipes and use rates.
Imports System.Xml.serialization
Imports GalberixFi2Express

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Fi2Serializable("resource")> _
Public Class ResourceUsage
    Inherits ObjectBase

    ''' <summary>
    ''' Starts as a new Resource, so fi2resource is not Nothing after construction, although the
    ''' setter accepts Nothing.
    ''' </summary>
    Private fi2resourceField As Resource = New Resource

    ''' <summary>
    ''' A Double defaults to 0, so a usage with no quantity set reads as zero rather than as absent.
    ''' </summary>
    Private fi2resource_quantityField As Double

    <Fi2Element("", 100)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2resource", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property fi2resource() As Resource
        Get
            Return Me.fi2resourceField
        End Get
        Set(ByVal value As Resource)
            Me.fi2resourceField = value
        End Set
    End Property

    <Fi2Element("quantity")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2resource_quantity", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Quantity() As Double
        Get
            Return Me.fi2resource_quantityField
        End Get
        Set(ByVal value As Double)
            Me.fi2resource_quantityField = value
        End Set
    End Property
End Class

Partial Public Class ResourceUsageCollection
    Inherits Fi2ObjectCollection(Of ResourceUsage)
End Class
