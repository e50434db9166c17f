''' <summary>
''' DebitItem
''' &lt;xs:complexType name="fi2leasedeb"&gt; 
''' </summary>
''' <remarks></remarks>
<Fi2Serializable("leasedeb")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DebitItem
    Inherits ObjectBase


    ''' <summary>
    ''' Only the two id collections are created in New. The strings, YearAmount, both dates and
    ''' Index all start as Nothing.
    ''' </summary>
    Private fi2leasedeb_idsField As IdCollection

    Private fi2leasedeb_sysidsField As SysIdCollection

    Private fi2leasedeb_descrField As String

    Private fi2leasedeb_accountField As String

    ''' <summary>
    ''' Object-valued and not created in New, so YearAmount reads as Nothing until a CurrencyValue
    ''' is assigned.
    ''' </summary>
    Private fi2leasedeb_yearamountField As CurrencyValue

    ''' <summary>
    ''' Held as String even though it is written with the XML integer data type.
    ''' </summary>
    Private fi2leasedeb_debitintervalField As String

    ''' <summary>
    ''' Start and end dates are independent nullables; either one, or both, may be absent.
    ''' </summary>
    Private fi2leasedeb_startdateField As Nullable(Of Date)

    Private fi2leasedeb_enddateField As Nullable(Of Date)

    Private fi2leasedeb_indexField As Index

    ''' <summary>
    ''' Runs the base constructor, then creates only Ids and SysIds so they can be appended to at
    ''' once.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.fi2leasedeb_idsField = New IdCollection
        Me.fi2leasedeb_sysidsField = New SysIdCollection
    End Sub

    ''' <summary>
    ''' XmlArray wraps the ids in fi2leasedeb_ids with one fi2_id child each; Nothing entries are
    ''' skipped because IsNullable is False.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasedeb_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
     Fi2Collection("ids", "fi2_id", 100)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2leasedeb_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2leasedeb_idsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayAttribute("fi2leasedeb_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("sysids", "fi2_sysid"), _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property SysIds() As SysIdCollection
        Get
            Return Me.fi2leasedeb_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2leasedeb_sysidsField = value
        End Set
    End Property

    <Fi2Element("descr"), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Description() As String
        Get
            Return Me.fi2leasedeb_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2leasedeb_descrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_account", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("account")> _
    Public Property Account() As String
        Get
            Return Me.fi2leasedeb_accountField
        End Get
        Set(ByVal value As String)
            Me.fi2leasedeb_accountField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_yearamount", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("yearamount")> _
     Public Property YearAmount() As CurrencyValue
        Get
            Return Me.fi2leasedeb_yearamountField
        End Get
        Set(ByVal value As CurrencyValue)
            Me.fi2leasedeb_yearamountField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer binds its integer data type to a String member, so the text is kept as given.
    ''' This class does not parse it or check that it is numeric or within any range.
    ''' </summary>
    <Fi2Element("debitinterval"), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_debitinterval", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
    Public Property DebitInterval() As String
        Get
            Return Me.fi2leasedeb_debitintervalField
        End Get
        Set(ByVal value As String)
            Me.fi2leasedeb_debitintervalField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date writes only the date part. Nothing here requires Startdate to fall on or
    ''' before Enddate, so a start in March and an end in January of the same year are both
    ''' accepted.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_startdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
     Fi2Element("startdate")> _
    Public Property Startdate() As Nullable(Of Date)
        Get
            Return Me.fi2leasedeb_startdateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2leasedeb_startdateField = value
        End Set
    End Property

    <Fi2Element("enddate"), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_enddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property Enddate() As Nullable(Of Date)
        Get
            Return Me.fi2leasedeb_enddateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2leasedeb_enddateField = value
        End Set
    End Property

    ''' <summary>
    ''' The property shares its name with its type, Index; in the As clause Visual Basic still
    ''' resolves Index to the type.
    ''' </summary>
    <Fi2Element("index"), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_index", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Index() As Index
        Get
            Return Me.fi2leasedeb_indexField
        End Get
        Set(ByVal value As Index)
            Me.fi2leasedeb_indexField = value
        End Set
    End Property

End Class

''' <summary>
''' DebitItem collection for associating DebitItems
''' </summary>
''' <remarks></remarks>
Public Class DebitItemCollection
    Inherits Fi2ObjectCollection(Of DebitItem)
   

End Class
