' Declares the space Fi2 entity with its name and description, a usage class and a status class, a
' common-area flag, links, areas, shapes, height and perimeter. The second Fi2 argument runs from
' 75 to 200 and equals the XmlElement Order wherever both are given.
Imports System.Xml.serialization
Imports GalberixFi2Express

<Fi2Serializable("space")> _
 Public Class Space
      Inherits StandardBase


      ''' <summary>
      ''' Name and Description are declared here rather than taken from a named base, at positions
      ''' 80 and 90, after SharingClass at 75.
      ''' </summary>
      <Fi2Collection("", "sharingclass", 75)> _
      Public Property SharingClass() As ClassCollection = New ClassCollection

      <Fi2Element("name", 80)> _
      Public Property Name() As String

      <Fi2Element("descr", 90)> _
      Public Property Description() As String

      <Fi2Element("usage", 130)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_usage", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
      Public Property Usage() As [Class]

      ''' <summary>
      ''' A Nullable Boolean keeps three states: common, not common, or not stated.
      ''' </summary>
      <Fi2Element("common", 140)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_common", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
      Public Property Common() As System.Nullable(Of Boolean)

      <Fi2Element("status", 150)> _
     <System.Xml.Serialization.XmlElementAttribute("fi2space_status", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
      Public Property Status() As [Class]

      ''' <summary>
      ''' The three collections start empty, so callers can add links, areas and shapes without
      ''' creating the collections first.
      ''' </summary>
      <Fi2Collection("", "objectlink", 160)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_objectlink", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160)> _
      Public Property ObjectLinks() As ObjectLinkCollection = New ObjectLinkCollection

      <Fi2Collection("", "area", 170)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170)> _
      Public Property Areas() As AreaCollection = New AreaCollection

      <Fi2Collection("", "shape", 180)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=180)> _
      Public Property Shapes() As ShapeCollection = New ShapeCollection

      ''' <summary>
      ''' Height and Perimeter are UnitValue objects that stay Nothing until set.
      ''' </summary>
      <Fi2Element("height", 190)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_height", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=190)> _
      Public Property Height() As UnitValue

      <Fi2Element("perimeter", 200)> _
      <System.Xml.Serialization.XmlElementAttribute("fi2space_perimeter", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=200)> _
      Public Property Perimeter() As UnitValue

  End Class
  Public Class SpaceCollection
      Inherits Fi2ObjectCollection(Of Space)

  End Class
