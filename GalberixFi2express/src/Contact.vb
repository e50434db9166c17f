' Models a contact record as a set of properties, each of which reads and writes one private field
' with no checks or conversion. Two sets of attributes describe how each value is written: the
' System.Xml.Serialization attributes drive XmlSerializer, and the Fi2Element and Fi2Collection
' attributes name the same values for the Fi2 writer. The constructor creates the Ids and SysIds
' collections so callers can add to them straight away. Addresses and all string fields start as
' Nothing until assigned. ContactCollection is a plain Collection(Of Contact) and does not derive
' from Fi2ObjectCollection.
Imports System.Xml.Serialization
''' <summary>
''' Contact 
''' &lt;xs:complexType name="fi2cont"&gt; 
''' </summary>
''' <remarks>
''' Fasta format element
''' </remarks>
<Fi2Serializable("cont")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Contact
    Inherits ObjectBase


    ''' <summary>
    ''' Ids and SysIds are created in New, so they are not Nothing right after construction; their
    ''' setters still accept any value, Nothing included.
    ''' </summary>
    Private fi2cont_idsField As IdCollection
    Private fi2cont_sysidsField As SysIdCollection
    Private fi2cont_classField As String
    Private fi2cont_fnameField As String
    Private fi2cont_mnameField As String
    Private fi2cont_lnameField As String
    Private fi2cont_fullnameField As String
    Private fi2cont_telField As String
    Private fi2cont_faxField As String
    Private fi2cont_emailField As String
    ''' <summary>
    ''' Not created in New, so it stays Nothing until a caller assigns a collection; adding an
    ''' address to a fresh Contact needs that assignment first.
    ''' </summary>
    Private fi2cont_addressField As AddressCollection


    ''' <summary>
    ''' Runs the base constructor first, then fills only the two id collections; the strings and
    ''' Addresses keep their default Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.fi2cont_idsField = New IdCollection
        Me.fi2cont_sysidsField = New SysIdCollection
    End Sub

    ''' <summary>
    ''' XmlArray wraps all ids in one fi2cont_ids element with one fi2_id child per entry, and
    ''' IsNullable False means a Nothing entry is left out rather than written as a nil element. The
    ''' first Fi2Collection argument, ids, mirrors that wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
     System.Xml.Serialization.XmlArrayAttribute("fi2cont_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("ids", "fi2_id", 100)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2cont_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2cont_idsField = value
        End Set
    End Property

    ''' <summary>
    ''' Same wrapped layout as Ids, here fi2cont_sysids around fi2_sysid items; unlike Ids, its
    ''' Fi2Collection passes no third argument.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
     System.Xml.Serialization.XmlArrayAttribute("fi2cont_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("sysids", "fi2_sysid")> _
    Public Property SysIds() As SysIdCollection
        Get
            Return Me.fi2cont_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2cont_sysidsField = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Class is a Visual Basic keyword; the brackets only escape the name, so
    ''' callers still write contact.Class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("class")> _
    Public Property [Class]() As String
        Get
            Return Me.fi2cont_classField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_classField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("fname")> _
    Public Property FName() As String
        Get
            Return Me.fi2cont_fnameField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_fnameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_mname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("mname")> _
    Public Property MName() As String
        Get
            Return Me.fi2cont_mnameField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_mnameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_lname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("lname")> _
    Public Property LName() As String
        Get
            Return Me.fi2cont_lnameField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_lnameField = value
        End Set
    End Property

    ''' <summary>
    ''' Held on its own and not built from FName, MName and LName, so changing the name parts leaves
    ''' FullName unchanged, and the reverse also holds.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fullname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("fullname")> _
    Public Property FullName() As String
        Get
            Return Me.fi2cont_fullnameField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_fullnameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_tel", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("tel")> _
    Public Property Tel() As String
        Get
            Return Me.fi2cont_telField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_telField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fax", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("fax")> _
    Public Property Fax() As String
        Get
            Return Me.fi2cont_faxField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_faxField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2cont_email", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("email")> _
    Public Property Email() As String
        Get
            Return Me.fi2cont_emailField
        End Get
        Set(ByVal value As String)
            Me.fi2cont_emailField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement on a collection writes each address as its own fi2cont_address element with no
    ''' wrapper. This matches the empty first Fi2Collection argument and differs from the wrapped
    ''' Ids.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "address")> _
    Public Property Addresses() As AddressCollection
        Get
            Return Me.fi2cont_addressField
        End Get
        Set(ByVal value As AddressCollection)
            Me.fi2cont_addressField = value
        End Set
    End Property

End Class
''' <summary>
''' Contact collection for associating a collection of Contacts with for example an actor.
''' </summary>
''' <remarks></remarks>
Public Class ContactCollection
    Inherits System.Collections.ObjectModel.Collection(Of Contact)
   
End Class
