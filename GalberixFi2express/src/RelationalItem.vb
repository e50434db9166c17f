' Holds one related object of any of several Fi2 entity kinds and records which XML element it
' came from or should be written as. Item carries the object and ItemTypeName carries the choice.
' XmlSerializer reads ItemTypeName to pick the element name when writing and sets it when reading,
' so anyone who assigns Item by hand must keep the two in step. RelationalItemCollection is a
' plain ordered list of these wrappers.
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class RelationalItem
	''' <summary>
	''' Typed as Object because the element list on Item admits many unrelated classes; assigning a
	''' type that is not listed there makes XmlSerializer fail when writing.
	''' </summary>
	Private itemField As Object
	''' <summary>
	''' Backing value for ItemTypeName; it holds the enum's default member until set, and that
	''' member need not match the object in Item.
	''' </summary>
	Private itemElementNameField As ItemTypeChoice

	''' <summary>
	''' Each attribute maps an element name to a type, and the choice identifier names ItemTypeName
	''' as the member that selects among them. Two names map to SpatiSystem (fi2spatisystem and
	''' fi2floor), so the type alone cannot decide the name. An item read from an fi2floor element
	''' comes back as a SpatiSystem with ItemTypeName set to the value for fi2floor, and it is
	''' written back as fi2floor only while that value is still set.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("fi2propertycontract", GetType(PropertyContract)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2assessmentunit", GetType(AssessmentUnit)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2facilityuse", GetType(FacilityUse)),  _
	 System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemTypeName"),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2vision", GetType(Vision)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2valueunit", GetType(ValueUnit)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2user", GetType(User)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2task", GetType(Task)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2structure", GetType([Structure])),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2strategy", GetType(Strategy)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2spatisystem", GetType(SpatiSystem)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2space", GetType(Space)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2salecontract", GetType(SaleContract)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2resuserate", GetType(ResUseRate)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2resourcerecipe", GetType(ResourceRecipe)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2qualification", GetType(Qualification)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2purchcontract", GetType(PurchContract)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2propertyowner", GetType(PropertyOwner)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2property", GetType([Property])),  _
	 System.Xml.Serialization.XmlElementAttribute("fi23dpropertyspace", GetType(ThreeDPropertySpace)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2process", GetType(Process)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2outcomemeasure", GetType(OutcomeMeasure)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2orgpartner", GetType(OrgPartner)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2organization", GetType(Organization)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2missiondescr", GetType(MissionDescr)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2method", GetType(Method)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2leasecontract", GetType(LeaseContract)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2indicatortype", GetType(IndicatorType)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2indicatorclass", GetType(IndicatorClass)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2indicator", GetType(Indicator)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2hierarchy", GetType(Hierarchy)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2goal", GetType(Goal)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2function", GetType([Function])),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2floor", GetType(SpatiSystem)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2equipment", GetType(Equipment)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2employmentcontract", GetType(EmploymentContract)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2elementcomponent", GetType(ElementComponent)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2element", GetType(Element)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2descr", GetType(Descr)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2constructcomplex", GetType(ConstructComplex)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuilding", GetType(CadestrialBuilding)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2businessidea", GetType(BusinessIdea)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2processinstance", GetType(ProcessInstance)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activityspace", GetType(ActivitySpace)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activityplan", GetType(ActivityPlan)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activityperf", GetType(ActivityPerf)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activityevent", GetType(ActivityEvent)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activityarea", GetType(ActivityArea)),  _
	 System.Xml.Serialization.XmlElementAttribute("fi2activity", GetType(Activity))>  _
	Public Property Item() As Object
		Get
			Return Me.itemField
		End Get
		Set(ByVal value As Object)
			' Setting Item leaves ItemTypeName unchanged; set both so the written element name
			' fits the object.
			Me.itemField = value
		End Set
	End Property

	''' <summary>
	''' XmlIgnore keeps the choice from being written as an element of its own; it serves only as
	''' the choice identifier for Item.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()>  _
	Public Property ItemTypeName() As ItemTypeChoice
		Get
			Return Me.itemElementNameField
		End Get
		Set(ByVal value As ItemTypeChoice)
			Me.itemElementNameField = value
		End Set
	End Property
End Class

Partial Public Class RelationalItemCollection
	Inherits Collections.ObjectModel.Collection(Of RelationalItem)
End Class
