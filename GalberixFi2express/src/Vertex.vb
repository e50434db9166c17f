' Represents one vertex of a geometric outline: a unit, optional x, y and z coordinates, an
' optional bulge value and a text value, each tagged with a Fi2 attribute or text marker.
' VertexCollection keeps the vertices in order.
Imports GalberixFi2Express

Partial Public Class Vertex
	Inherits ObjectBase

	''' <summary>
	''' Unit and Value start as empty strings rather than Nothing.
	''' </summary>
	Private unitField As String = ""

	''' <summary>
	''' Nullable, so an omitted coordinate can be told apart from 0.
	''' </summary>
	Private xField As System.Nullable(Of Double)

	Private yField As System.Nullable(Of Double)

	Private zField As System.Nullable(Of Double)

	Private bulgeField As System.Nullable(Of Double)

	Private valueField As String = ""

	<Fi2Attribute("unit")>
	Public Property Unit() As String
		Get
			Return Me.unitField
		End Get
		Set
			Me.unitField = Value
		End Set
	End Property

	<Fi2Attribute("x")>
	Public Property X() As System.Nullable(Of Double)
		Get
			Return Me.xField
		End Get
		Set
			Me.xField = Value
		End Set
	End Property

	<Fi2Attribute("y")>
	Public Property Y() As System.Nullable(Of Double)
		Get
			Return Me.yField
		End Get
		Set
			Me.yField = Value
		End Set
	End Property

	<Fi2Attribute("z")>
	Public Property Z() As System.Nullable(Of Double)
		Get
			Return Me.zField
		End Get
		Set
			Me.zField = Value
		End Set
	End Property

	<Fi2Attribute("bulge")>
	Public Property Bulge() As System.Nullable(Of Double)
		Get
			Return Me.bulgeField
		End Get
		Set
			Me.bulgeField = Value
		End Set
	End Property

	<Fi2Text()>
	Public Property Value() As String
		Get
			Return Me.valueField
		End Get
		Set
			Me.valueField = Value
		End Set
	End Property

End Class

Partial Public Class VertexCollection
	Inherits Fi2ObjectCollection(Of Vertex)

End Class
