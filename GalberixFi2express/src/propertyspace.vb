' Describes a three-dimensional property space as a standard record extended with a height, x and
' y coordinates kept as strings, and a nested Area. All of these are written as unqualified
' elements at Order 200 to 230. A typed collection holds several spaces.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Fi2Serializable("3dpropspace")> _
Public Class ThreeDPropertySpace
    Inherits StandardBase
    <XmlElement("fi23dpropspace_height", Form:=schema.XmlSchemaForm.Unqualified, Order:=200), _
     Fi2ElementAttribute("height", 100)> _
    Public Property Height As UnitValue
    <XmlElement("fi23dpropspace_ycoord", Form:=schema.XmlSchemaForm.Unqualified, Order:=210), _
     Fi2ElementAttribute("ycoord")> _
    Public Property YCoord As String
    <XmlElement("fi23dpropspace_xcoord", Form:=schema.XmlSchemaForm.Unqualified, Order:=220), _
     Fi2ElementAttribute("xcoord")> _
    Public Property XCoord As String

    <XmlElement("fi23dpropspace_area", Form:=schema.XmlSchemaForm.Unqualified, Order:=230), _
      Fi2ElementAttribute("area")> _
    Public Property Area As Area
End Class
Public Class ThreeDPropertySpaceCollection
    Inherits Fi2ObjectCollection(Of ThreeDPropertySpace)
End Class
