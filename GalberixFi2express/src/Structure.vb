' Declares the struct Fi2 entity: a numbered, named structure with height, usage and function, map
' coordinates, and construction, reconstruction and assessment years, plus areas, addresses and
' shapes. The Fi2 order numbers run from 75 to 230 and equal the XmlElement Order wherever both
' are given.
Imports System.Xml.serialization
Imports GalberixFi2Express

<Fi2Serializable("struct")> _
 Public Class [Structure]
     Inherits StandardBase

     ''' <summary>
     ''' Number, Name and Description carry only Fi2 tags, at positions 75, 80 and 90, ahead of the
     ''' members numbered 130 and up.
     ''' </summary>
     <Fi2Element("number", 75)> _
     Public Property Number() As String

     <Fi2Element("name", 80)> _
     Public Property Name() As String

     <Fi2Element("descr", 90)> _
     Public Property Description() As String

     <Fi2Element("height", 130)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_height", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
     Public Property Height() As UnitValue

     <Fi2Element("usage", 140)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_usage", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
     Public Property Usage() As String

     ''' <summary>
     ''' The name is bracketed because Function is a Visual Basic keyword; the same holds for the
     ''' class name Structure.
     ''' </summary>
     <Fi2Element("function", 150)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_function", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
     Public Property [Function]() As String

     ''' <summary>
     ''' Coordinates are kept as strings, so no numeric format or range is enforced here.
     ''' </summary>
     <Fi2Element("xcoord", 160)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_xcoord", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160)> _
     Public Property XCoord() As String

     <Fi2Element("ycoord", 170)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_ycoord", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170)> _
     Public Property YCoord() As String

     ''' <summary>
     ''' The years are strings too, so an empty or non-numeric value passes through unchanged.
     ''' </summary>
     <Fi2Element("constryear", 180)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_constryear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=180)> _
     Public Property ConstrYear() As String

     <Fi2Element("reconstryear", 190)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_reconstryear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=190)> _
     Public Property ReconstrYear() As String

     <Fi2Element("assessyear", 200)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_assessyear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=200)> _
     Public Property AssessYear() As String

     ''' <summary>
     ''' Areas, Addresses and Shapes start as empty collections and are not Nothing after
     ''' construction unless they are reassigned.
     ''' </summary>
     <Fi2Collection("", "area", 210)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=210)> _
     Public Property Areas() As AreaCollection = New AreaCollection

     <Fi2Collection("", "address", 220)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=220)> _
     Public Property Addresses() As AddressCollection = New AddressCollection

     <Fi2Collection("", "shape", 230)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2struct_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=230)> _
     Public Property Shapes() As ShapeCollection = New ShapeCollection

 End Class
 Public Class StructureCollection
     Inherits Fi2ObjectCollection(Of [Structure])
 End Class
