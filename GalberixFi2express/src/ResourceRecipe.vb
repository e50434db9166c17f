' Describes the resrecipe Fi2 entity: a named recipe that lists resource usages and owners and has
' an estimated cost.
Imports GalberixFi2Express

<Fi2Serializable("resrecipe")> _
Public Class ResourceRecipe
	Inherits NamedStandardBase

	''' <summary>
	''' Both collections start empty rather than Nothing, so callers can add to them straight away.
	''' </summary>
	<Fi2Collection("", "resource", 100)> _
	<System.Xml.Serialization.XmlElement("fi2resrecipe_resource", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)> _
	Public Property Resources() As ResourceUsageCollection = New ResourceUsageCollection

	<Fi2Collection("", "owner")> _
	<System.Xml.Serialization.XmlElement("fi2resrecipe_owner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)> _
	Public Property Owners() As ObjectOwnerCollection = New ObjectOwnerCollection

	''' <summary>
	''' It has no initializer, so EstCost stays Nothing until set.
	''' </summary>
	<Fi2Element("estcost")> _
	<System.Xml.Serialization.XmlElement("fi2resrecipe_estcost", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
	Public Property EstCost() As CurrencyValue


End Class

Public Class ResourceRecipeCollection
	Inherits Fi2ObjectCollection(Of ResourceRecipe)
End Class
