' Holds a geometric shape as a list of polygons and a list of points. ShapeCollection groups
' shapes for spaces, spatial systems and structures.
Imports System.Xml.serialization
Imports GalberixFi2Express

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class Shape
	Inherits ObjectBase

	''' <summary>
	''' Both lists are created with the object, so Polygons and Points are not Nothing unless a
	''' caller assigns Nothing through the setters.
	''' </summary>
	Private fi2polygonField As PolygonCollection = New PolygonCollection

	Private fi2pointField As PointCollection = New PointCollection

	<System.Xml.Serialization.XmlElementAttribute("fi2polygon", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),Fi2Collection("","fi2polygon")>  _
	Public Property Polygons() As PolygonCollection
		Get
			Return fi2polygonField
		End Get
		Set
			fi2polygonField = Value
		End Set
	End Property

	<Fi2Collection("", "fi2point")> _
	<System.Xml.Serialization.XmlElementAttribute("fi2point", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
	Public Property Points() As PointCollection
		Get
			Return fi2pointField
		End Get
		Set
			fi2pointField = Value
		End Set
	End Property

End Class

Partial Public Class ShapeCollection
	Inherits Fi2ObjectCollection(Of Shape)

End Class
