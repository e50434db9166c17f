' Models a postal address with identifiers, classifications, free address lines, locality fields
' and phone numbers, and lets callers build one from plain strings. The convenience constructor
' fills the lines and locality fields. AddressCollection.Add wraps that constructor so an address
' is created and stored in one call. Identifier lists are wrapped in container elements, while
' classes and address lines repeat without a wrapper.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Serializable(), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("addr"), DebuggerStepThrough()>
Public Class Address
    Inherits ObjectBase
    ''' <summary>
    ''' The collections start as empty instances, so callers can add to them at once without a null
    ''' check.
    ''' </summary>
    <XmlArray("fi2addr_ids", Form:=Schema.XmlSchemaForm.Unqualified), XmlArrayItem("fi2_id", Form:=Schema.XmlSchemaForm.Unqualified, IsNullable:=False), Fi2Collection("ids", "fi2_id", 100)> Public Property Ids() As New IdCollection
    <XmlArray("fi2addr_sysids", Form:=Schema.XmlSchemaForm.Unqualified), XmlArrayItem("fi2_sysid", Form:=Schema.XmlSchemaForm.Unqualified, IsNullable:=False), Fi2Collection("sysids", "fi2_sysid")> Public Property SysIds() As New SysIdCollection
    <XmlElement("fi2addr_class", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "class")> Public Property Classes() As New ClassCollection
    <XmlElement("fi2addr_descr", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("descr")> Public Property Descr() As String

    <XmlElement("fi2addr_addrline", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "addrline")> Public Property AddressLines() As New Fi2StringCollection

    <XmlElement("fi2addr_zipcode", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("zipcode")> Public Property Zip() As String
    <XmlElement("fi2addr_city", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("city")> Public Property City() As String
    <XmlElement("fi2addr_country", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("country")> Public Property Country() As String
    <XmlElement("fi2addr_region", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("region")> Public Property Region() As String
    <XmlElement("fi2addr_tel", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("tel")> Public Property Tel() As String
    <XmlElement("fi2addr_fax", Form:=Schema.XmlSchemaForm.Unqualified), Fi2Element("fax")> Public Property Fax() As String

    ''' <summary>
    ''' XmlSerializer uses this parameterless constructor when reading, which leaves the collections
    ''' empty and the strings Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal address As String, Optional ByVal address2 As String = Nothing, Optional ByVal zipcode As String = Nothing, Optional ByVal city As String = Nothing, Optional ByVal country As String = Nothing, Optional ByVal description As String = Nothing)
        ' The first line is added unconditionally, even when it is Nothing, while address2 is
        ' added only when given. So New Address("Main St 1") has one line, and passing two strings
        ' gives two.
        AddressLines.Add(address)
        If address2 IsNot Nothing Then
            AddressLines.Add(address2)
        End If
        Me.Zip = zipcode
        Me.City = city
        Me.Country = country
        Me.Descr = description
    End Sub
End Class
Public Class AddressCollection
    Inherits Fi2ObjectCollection(Of Address)
    ''' <summary>
    ''' Returns the instance it stored, so further fields such as Tel or Ids can be set on it after
    ''' the call.
    ''' </summary>
    Public Overloads Function Add(ByVal address As String, Optional ByVal address2 As String = Nothing, Optional ByVal zipcode As String = Nothing, Optional ByVal city As String = Nothing, Optional ByVal country As String = Nothing, Optional ByVal description As String = Nothing) As Address
        Dim adr As New Address(address, address2, zipcode, city, country, description)
        MyBase.Add(adr)
        Return adr
    End Function
End Class
