' Declares the spsys Fi2 entity: a named spatial system with a multilingual full name, addresses,
' areas, shapes and a validity period. The order numbers rise from 80 to 170, and from 130 onward
' they equal the XmlElement Order.
Imports System.Xml.serialization
Imports GalberixFi2Express
<Fi2Serializable("spsys")> _
Partial Public Class SpatiSystem
    Inherits StandardBase

    <Fi2Element("name", 80)> _
    Public Property Name() As String

    ''' <summary>
    ''' FullName is a collection of language strings, created empty along with the other
    ''' collections.
    ''' </summary>
    <Fi2Collection("", "fullname", 85)> _
    Public Property FullName() As LangStringCollection = New LangStringCollection

    <Fi2Element("descr", 90)> _
    Public Property Description() As String

    <Fi2Collection("", "address", 130)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2spsys_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    Public Property Addresses() As AddressCollection = New AddressCollection

    <Fi2Collection("", "area", 140)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2spsys_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    Public Property Areas() As AreaCollection = New AreaCollection

    <Fi2Collection("", "shape", 150)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2spsys_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    Public Property Shapes() As ShapeCollection = New ShapeCollection

    ''' <summary>
    ''' DataType date writes only the calendar date, and Nullable leaves either end of the period
    ''' open when it is unset.
    ''' </summary>
    <Fi2Element("startdate", 160)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2spsys_startdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160, DataType:="date")> _
    Public Property StartDate() As System.Nullable(Of Date)

    <Fi2Element("enddate", 170)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2spsys_enddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170, DataType:="date")> _
    Public Property EndDate() As System.Nullable(Of Date)

End Class
Public Class SpatiSystemCollection
    Inherits Fi2ObjectCollection(Of SpatiSystem)
End Class
