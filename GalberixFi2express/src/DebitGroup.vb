''' <summary>
''' DebitGroup
''' &lt;xs:complexType name="fi2leasegrp"&gt; 
''' </summary>
''' <remarks></remarks>
<Fi2Serializable("leasegrp")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DebitGroup
    Inherits ObjectBase


    ''' <summary>
    ''' Ids, SysIds and Item are all created in New; only Description starts as Nothing.
    ''' </summary>
    Private fi2leasegrp_idsField As IdCollection

    Private fi2leasegrp_sysidsField As SysIdCollection

    Private fi2leasegrp_descrField As String

    Private fi2leasegrp_itemField As DebitItemCollection

    ''' <summary>
    ''' Runs the base constructor first, then creates the three collections so ids, system ids and
    ''' debit items can be appended without a prior assignment.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.fi2leasegrp_idsField = New IdCollection
        Me.fi2leasegrp_sysidsField = New SysIdCollection
        Me.fi2leasegrp_itemField = New DebitItemCollection
    End Sub

    ''' <summary>
    ''' The order of attributes in this list has no effect. The result is a wrapped fi2leasegrp_ids
    ''' element with fi2_id children, and Nothing entries are skipped because IsNullable is False.
    ''' </summary>
    <Fi2Collection("ids", "fi2_id", 100), _
    System.Xml.Serialization.XmlArrayAttribute("fi2leasegrp_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2leasegrp_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2leasegrp_idsField = value
        End Set
    End Property

    <Fi2Collection("sysids", "fi2_sysid"), _
    System.Xml.Serialization.XmlArrayAttribute("fi2leasegrp_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property SysIds() As SysIdCollection
        Get
            Return Me.fi2leasegrp_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2leasegrp_sysidsField = value
        End Set
    End Property

    <Fi2Element("descr"), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasegrp_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Description() As String
        Get
            Return Me.fi2leasegrp_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2leasegrp_descrField = value
        End Set
    End Property

    ''' <summary>
    ''' Despite the singular name, this holds the whole DebitItemCollection; each DebitItem is
    ''' written as its own fi2leasegrp_item element, with no wrapper.
    ''' </summary>
    <Fi2Collection("", "item"), _
    System.Xml.Serialization.XmlElementAttribute("fi2leasegrp_item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Item() As DebitItemCollection
        Get
            Return Me.fi2leasegrp_itemField
        End Get
        Set(ByVal value As DebitItemCollection)
            ' Assigning here replaces the collection made in New; assigning Nothing leaves no
            ' collection for later adds.
            Me.fi2leasegrp_itemField = value
        End Set
    End Property

End Class


''' <summary>
''' Leasegrp collecion for associating leasegrp elements to a leasing
''' </summary>
''' <remarks></remarks>
Public Class DebitGroupCollection
    Inherits Fi2ObjectCollection(Of DebitGroup)
   

End Class
