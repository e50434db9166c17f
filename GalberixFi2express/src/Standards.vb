' Defines the data classes for a set of FI2 standard records, such as equipment, facility uses,
' leases, methods, hierarchies, actors and organizations, along with a collection class for most
' of them. Each record class carries a Fi2Serializable tag, and most of its properties carry both
' XmlSerializer attributes and Fi2Element or Fi2Collection tags, so two serializers can read and
' write the same backing fields. Every property is a plain get/set over a private field, with no
' validation and no cross-field rules. Collection-valued fields are created when the object is
' built, while single objects such as [Class], Address or Partner start as Nothing. None of these
' classes needs a particular call order.
Option Explicit On

#Region " ROOMS "

''' <summary>
''' Equipment record, tagged "equipment". It declares Name and Description itself, next to the
''' fields it inherits from StandardBase.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.SerializableAttribute(), _
Fi2Serializable("equipment")> _
Public Class Equipment
	Inherits StandardBase

	Private fi2equipment_popularnameField As String
	Private fi2equipment_commentField As String
       Private fi2equipment_manufactureField As String
       Private fi2equipment_typeField As String
       ''' <summary>
       ''' Created eagerly, so Shapes is never Nothing unless a caller assigns Nothing through the
       ''' setter.
       ''' </summary>
       Private fi2equipment_shapeField As New ShapeCollection
       Private mName As String
       Private mDescription As String

       ''' <summary>
       ''' This property and Description carry only a Fi2 tag and no XmlSerializer attribute.
       ''' XmlSerializer therefore falls back to the property name as the element name, here "Name",
       ''' rather than a fi2equipment_ prefixed one.
       ''' </summary>
       <Fi2Element("name", 80)> _
       Public Property Name() As String
           Get
               Return mName
           End Get
           Set(ByVal value As String)
               mName = value
           End Set
       End Property

       <Fi2Element("descr", 90)> _
       Public Property Description() As String
           Get
               Return mDescription
           End Get
           Set(ByVal value As String)
               mDescription = value
           End Set
       End Property

       ''' <summary>
       ''' This property carries both names: "fi2equipment_popularname" for XmlSerializer and
       ''' "popularname" for the Fi2 tag. Renaming one does not rename the other.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2equipment_popularname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("popularname", 100)> _
       Public Property PopularName() As String
           Get
               Return Me.fi2equipment_popularnameField
           End Get
           Set(ByVal value As String)
               Me.fi2equipment_popularnameField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2equipment_comment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("comment")> _
       Public Property Comment() As String
           Get
               Return Me.fi2equipment_commentField
           End Get
           Set(ByVal value As String)
               Me.fi2equipment_commentField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2equipment_manufacture", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("manufacture")> _
       Public Property Manufacture() As String
           Get
               Return Me.fi2equipment_manufactureField
           End Get
           Set(ByVal value As String)
               Me.fi2equipment_manufactureField = value
           End Set
       End Property

       ''' <summary>
       ''' The brackets escape the reserved word Type so it can be used as a property name. It is a
       ''' free-text string, not a System.Type.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2equipment_type", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("type")> _
       Public Property [Type]() As String
           Get
               Return Me.fi2equipment_typeField
           End Get
           Set(ByVal value As String)
               Me.fi2equipment_typeField = value
           End Set
       End Property

       ''' <summary>
       ''' XmlElementAttribute on a collection makes XmlSerializer write each shape as a repeated
       ''' fi2equipment_shape sibling element with no wrapper. The empty first argument to
       ''' Fi2Collection matches that flat layout, and "shape" is the item name; compare Index.Ids,
       ''' where both serializers are given a wrapper name.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2equipment_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2CollectionAttribute("", "shape")> _
       Public Property Shapes() As ShapeCollection
           Get
               Return Me.fi2equipment_shapeField
           End Get
           Set(ByVal value As ShapeCollection)
               Me.fi2equipment_shapeField = value
           End Set
       End Property
   End Class

   ''' <summary>
   ''' Adds no members, so every list behaviour comes from Fi2ObjectCollection(Of Equipment).
   ''' </summary>
   Public Class EquipmentCollection
       Inherits Fi2ObjectCollection(Of Equipment)


   End Class

#End Region

#Region " Facilities "

   ''' <summary>
   ''' Facility-use record, tagged "facilityuse". Its only own data is the list of requirement
   ''' values.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
   System.SerializableAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   Fi2Serializable("facilityuse")> _
   Public Class FacilityUse
       Inherits DescribedStandardBase

       ''' <summary>
       ''' Created eagerly, so reading Req on a new object yields an empty collection rather than
       ''' Nothing.
       ''' </summary>
       Private fi2facilityuse_reqField As New ValueCollection

       ''' <summary>
       ''' The two serializers are given different numbers here: XmlSerializer Order 110 and 100 in
       ''' the Fi2 tag. Each value affects only its own serializer.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2facilityuse_req", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110), _
        Fi2CollectionAttribute("", "req", 100)> _
       Public Property Req() As ValueCollection
           Get
               Return Me.fi2facilityuse_reqField
           End Get
           Set(ByVal value As ValueCollection)
               Me.fi2facilityuse_reqField = value
           End Set
       End Property
   End Class

   Public Class FacilityUseCollection
       Inherits Fi2ObjectCollection(Of FacilityUse)

   End Class

#End Region

#Region "SPACE SYSTEM"

   ''' <summary>
   ''' Tagged "spsys" and adds nothing to SpatiSystem, so its whole shape is inherited.
   ''' </summary>
   <Fi2Serializable("spsys")> _
Public Class Floor
       Inherits SpatiSystem


   End Class
   Public Class FloorCollection
       Inherits Fi2ObjectCollection(Of Floor)


   End Class

#End Region

#Region " UNWORKED STANDARDS "

   ''' <summary>
   ''' Brackets escape the reserved word Function. The class has no members of its own, and
   ''' everything comes from DescribedStandardBase.
   ''' </summary>
   <Fi2Serializable("function")> _
   Public Class [Function]
       Inherits DescribedStandardBase


   End Class

   Public Class FunctionCollection
       Inherits Fi2ObjectCollection(Of [Function])


   End Class


#End Region

   ''' <summary>
   ''' Adds nothing to NamedAndDescribedStandardBase apart from its "goal" tag.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("goal")> _
Public Class Goal
       Inherits NamedAndDescribedStandardBase

   End Class

   Public Class GoalCollection
       Inherits Fi2ObjectCollection(Of Goal)
   End Class

   ''' <summary>
   ''' Index record, tagged "index". It derives from ObjectBase rather than from the standard base
   ''' classes used elsewhere in this file, and it has no collection class here.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
  System.SerializableAttribute(), _
  System.ComponentModel.DesignerCategoryAttribute("code"), _
  Fi2Serializable("index")> _
 Public Class Index
       Inherits ObjectBase

       ''' <summary>
       ''' Created eagerly, so Ids is never Nothing unless the setter is given Nothing.
       ''' </summary>
       Private fi2index_idsField As New IdCollection
       Private fi2index_comparemonthField As String
       Private fi2index_indexfactorField As Double

       ''' <summary>
       ''' XmlArray together with XmlArrayItem makes XmlSerializer write one fi2index_ids wrapper
       ''' element that holds one fi2_id element per entry. Fi2Collection is given the parallel
       ''' pair, "ids" as the wrapper and "fi2_id" as the item.
       ''' </summary>
       <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
        System.Xml.Serialization.XmlArrayAttribute("fi2index_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
               Fi2CollectionAttribute("ids", "fi2_id")> _
       Public Property Ids() As IdCollection
           Get
               Return Me.fi2index_idsField
           End Get
           Set(ByVal value As IdCollection)
               Me.fi2index_idsField = value
           End Set
       End Property

       ''' <summary>
       ''' Held as a String, so XmlSerializer writes it unchanged under the xsd gYearMonth type,
       ''' which is year and month in the form YYYY-MM. The text is not parsed or checked here.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2index_comparemonth", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="gYearMonth"), Fi2ElementAttribute("comparemonth")> _
       Public Property CompareMonth() As String
           Get
               Return Me.fi2index_comparemonthField
           End Get
           Set(ByVal value As String)
               Me.fi2index_comparemonthField = value
           End Set
       End Property

       ''' <summary>
       ''' A Double defaults to 0, so an index whose factor was never set still carries 0 rather
       ''' than having the element left out.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2index_indexfactor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
           Fi2ElementAttribute("indexfactor")> _
       Public Property IndexFactor() As Double
           Get
               Return Me.fi2index_indexfactorField
           End Get
           Set(ByVal value As Double)
               Me.fi2index_indexfactorField = value
           End Set
       End Property
   End Class

#Region " HIERARCHY "

   ''' <summary>
   ''' Hierarchy record, tagged "hierarchy". It holds free-text descriptions plus the tree entries,
   ''' each of which is a HierarchyItem.
   ''' </summary>
   <Fi2Serializable("hierarchy")> _
Public Class Hierarchy
       Inherits NamedStandardBase

       ''' <summary>
       ''' Each string becomes its own fi2hierarchy_descr element. The list starts empty, so an
       ''' object with no descriptions writes none.
       ''' </summary>
       Private mDescriptions As New System.Collections.ObjectModel.Collection(Of String)
       Private mHierarchyItems As New HierarchyItemCollection

       ''' <summary>
       ''' XmlSerializer Order 110 and 120 put all description elements before all item elements.
       ''' The Fi2 tag gives the descriptions 100 instead.
       ''' </summary>
       <System.Xml.Serialization.XmlElement("fi2hierarchy_descr", Order:=110), _
       Fi2Collection("", "descr", 100)> _
       Public Property Descriptions() As System.Collections.ObjectModel.Collection(Of String)
           Get
               Return mDescriptions
           End Get
           Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
               mDescriptions = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElement("fi2hierarchy_item", Order:=120),
           Fi2CollectionAttribute("", "item")> _
       Public Property Items() As HierarchyItemCollection
           Get
               Return mHierarchyItems
           End Get
           Set(ByVal value As HierarchyItemCollection)
               mHierarchyItems = value
           End Set
       End Property
   End Class

   Public Class HierarchyCollection
       Inherits Fi2ObjectCollection(Of Hierarchy)
   End Class

   ''' <summary>
   ''' A single hierarchy entry, tagged "hieritem". SubIds holds plain strings rather than object
   ''' references, so any link to other entries exists only through matching text.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
   System.SerializableAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   Fi2Serializable("hieritem")> _
  Public Class HierarchyItem
       Inherits ObjectBase

       Private fi2hieritem_ownerField As String

       Private fi2hieritem_nameField As String

       Private fi2hieritem_descrField As New System.Collections.ObjectModel.Collection(Of String)

       ''' <summary>
       ''' Starts as Nothing, unlike the two string collections in this class, so callers must check
       ''' it before reading its members.
       ''' </summary>
       Private fi2hieritem_classField As [Class]

       ''' <summary>
       ''' Created eagerly, so an entry with no sub-ids serializes as zero fi2hieritem_subid
       ''' elements rather than failing on Nothing.
       ''' </summary>
       Private fi2hieritem_subidField As New System.Collections.ObjectModel.Collection(Of String)


       <System.Xml.Serialization.XmlElementAttribute("fi2hieritem_owner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("owner", 100)> _
       Public Property Owner() As String
           Get
               Return fi2hieritem_ownerField
           End Get
           Set(ByVal value As String)
               Me.fi2hieritem_ownerField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2hieritem_name", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
        Fi2Element("name")> _
       Public Property Name() As String
           Get
               Return Me.fi2hieritem_nameField
           End Get
           Set(ByVal value As String)
               Me.fi2hieritem_nameField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2hieritem_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "descr")> _
       Public Property Descriptions() As System.Collections.ObjectModel.Collection(Of String)
           Get
               Return Me.fi2hieritem_descrField
           End Get
           Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
               Me.fi2hieritem_descrField = value
           End Set
       End Property

       ''' <summary>
       ''' Both the property name and its type are escaped with brackets because Class is a reserved
       ''' word.
       ''' </summary>
       <System.Xml.Serialization.XmlElement("fi2hieritem_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("class")> _
       Public Property [Class]() As [Class]
           Get
               Return Me.fi2hieritem_classField
           End Get
           Set(ByVal value As [Class])
               Me.fi2hieritem_classField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2hieritem_subid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "subid")> _
       Public Property SubIds() As System.Collections.ObjectModel.Collection(Of String)
           Get
               Return Me.fi2hieritem_subidField
           End Get
           Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
               Me.fi2hieritem_subidField = value
           End Set
       End Property
   End Class

   Public Class HierarchyItemCollection
       Inherits Fi2ObjectCollection(Of HierarchyItem)
   End Class

#End Region

   ''' <summary>
   ''' Indicator, IndicatorClass and IndicatorType add no members and differ only by their tag and
   ''' base class.
   ''' </summary>
   <System.SerializableAttribute(), _
Fi2Serializable("indicator")> _
Public Class Indicator
       Inherits NamedAndDescribedStandardBase

   End Class

   Public Class IndicatorCollection
       Inherits Fi2ObjectCollection(Of Indicator)
   End Class

   ''' <summary>
   ''' Derives from StandardBase, whereas Indicator and IndicatorType derive from
   ''' NamedAndDescribedStandardBase, so this class gets only what StandardBase provides.
   ''' </summary>
   <System.SerializableAttribute(), _
Fi2Serializable("indicatorclass")> _
Public Class IndicatorClass
       Inherits StandardBase

   End Class

   Public Class IndicatorClassCollection
       Inherits Fi2ObjectCollection(Of IndicatorClass)
   End Class

   <System.SerializableAttribute(), _
Fi2Serializable("indicatortype")> _
Public Class IndicatorType
       Inherits NamedAndDescribedStandardBase

   End Class

   Public Class IndicatorTypeCollection
       Inherits Fi2ObjectCollection(Of IndicatorType)
   End Class

   ''' <summary>
   ''' Its one own member is the vertex list, on top of whatever ObjectBase provides.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
   System.SerializableAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code")> _
   Public Class Interference
       Inherits ObjectBase

       Private fi2vertexField As New VertexCollection

       ''' <summary>
       ''' Unlike the other collections in this file, the Fi2 item name given here keeps the fi2
       ''' prefix: "fi2vertex", not "vertex".
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2vertex", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
       Fi2CollectionAttribute("", "fi2vertex", 100)> _
       Public Property Vertices() As VertexCollection
           Get
               Return Me.fi2vertexField
           End Get
           Set(ByVal value As VertexCollection)
               Me.fi2vertexField = value
           End Set
       End Property

   End Class

#Region " ACTOR "

   '    Actor stored inside a FI2 package
   <System.SerializableAttribute(), _
   Fi2Serializable("actor")> _
   Public Class Actor
       Inherits ElementBase

       ''' <summary>
       ''' Created eagerly so that New(name) can set FullName straight away without a Nothing check.
       ''' </summary>
       Private fi2actor_partnerField As New Partner
       Private fi2roles As New ClassCollection

       ''' <summary>
       ''' Declaring New(name) removes the implicit parameterless constructor in VB. This explicit
       ''' one keeps "New Actor()" available, which XmlSerializer needs in order to build instances.
       ''' </summary>
       Public Sub New()
           MyBase.New()
       End Sub

       ''' <summary>
       ''' Stores the name only in the partner's FullName. Assigning a new ActorPartner afterwards
       ''' discards it.
       ''' </summary>
       Public Sub New(ByVal name As String)
           MyBase.New()
           fi2actor_partnerField.FullName = name
       End Sub


       ''' <summary>
       ''' Unlike the other elements in this file, this one gives no Form, so the XmlSerializer
       ''' default applies to the fi2actor_partner element.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2actor_partner"), Fi2ElementAttribute("partner")> _
       Public Property ActorPartner() As Partner
           Get
               Return Me.fi2actor_partnerField
           End Get
           Set(ByVal value As Partner)
               Me.fi2actor_partnerField = value
           End Set
       End Property

       ''' <summary>
       ''' Roles are classification entries, each written as a repeated fi2actor_role element. The
       ''' list starts empty.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2actor_role", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "role")> _
       Public Property Roles() As ClassCollection
           Get
               Return Me.fi2roles
           End Get
           Set(ByVal value As ClassCollection)
               Me.fi2roles = value
           End Set
       End Property
   End Class

#End Region

   ''' <summary>
   ''' Lease record, tagged "lease". It holds its dates, two classification fields, the notice time,
   ''' and the debit groups and actors involved.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
  System.SerializableAttribute(), _
  System.ComponentModel.DesignerCategoryAttribute("code"), _
  Fi2Serializable("lease")> _
 Public Class LeaseContract
       Inherits StandardBase

       Private fi2lease_descrField As New System.Collections.ObjectModel.Collection(Of String)

       ''' <summary>
       ''' A non-nullable Date, unlike every other date in this class. It defaults to Date.MinValue
       ''' when never set, and without a DataType XmlSerializer writes it as a full dateTime
       ''' including the time part.
       ''' </summary>
       Private fi2lease_initialdateField As Date

       ''' <summary>
       ''' The dates declared as Nullable(Of Date) can hold Nothing to mean "not set". XmlSerializer
       ''' leaves out the element for a Nothing value instead of writing a default date.
       ''' </summary>
       Private fi2lease_endingdateField As Nullable(Of Date)

       Private fi2lease_currenddateField As Nullable(Of Date)

       Private fi2lease_noticedateField As Nullable(Of Date)

       Private fi2lease_terminateddateField As Nullable(Of Date)

       ''' <summary>
       ''' Backs NoticeStatus and starts as Nothing, as does fi2lease_termreasonField.
       ''' </summary>
       Private fi2lease_noticetatusField As [Class]

       Private fi2lease_renewaldateField As Nullable(Of Date)

       Private fi2lease_termreasonField As [Class]

       ''' <summary>
       ''' Held as a String even though its XML type is integer, because XmlSerializer maps xsd
       ''' integer to String. The text is therefore not range-checked or parsed here.
       ''' </summary>
       Private fi2lease_noticetimeField As String

       Private fi2lease_debitgroupField As New DebitGroupCollection

       Private fi2lease_actorField As New ActorCollection

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "descr")> _
       Public Property Descriptions() As System.Collections.ObjectModel.Collection(Of String)
           Get
               Return Me.fi2lease_descrField
           End Get
           Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
               Me.fi2lease_descrField = value
           End Set
       End Property

       ''' <summary>
       ''' Only Actors is given the number 100 in its Fi2 tag. The other lease properties give none.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2lease_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "actor", 100)> _
       Public Property Actors() As ActorCollection
           Get
               Return Me.fi2lease_actorField
           End Get
           Set(ByVal value As ActorCollection)
               Me.fi2lease_actorField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_initialdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
        Fi2Element("initialdate")> _
       Public Property InitialDate() As Date
           Get
               Return Me.fi2lease_initialdateField
           End Get
           Set(ByVal value As Date)
               Me.fi2lease_initialdateField = value
           End Set
       End Property

       ''' <summary>
       ''' DataType "date" makes XmlSerializer write only the date part of the value, dropping the
       ''' time. The other nullable lease dates do the same.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2lease_endingdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("endingdate")> _
       Public Property EndingDate() As Nullable(Of Date)
           Get
               Return Me.fi2lease_endingdateField
           End Get
           Set(ByVal value As Nullable(Of Date))
               Me.fi2lease_endingdateField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_currenddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("currenddate")> _
       Public Property CurrEndDate() As Nullable(Of Date)
           Get
               Return Me.fi2lease_currenddateField
           End Get
           Set(ByVal value As Nullable(Of Date))
               Me.fi2lease_currenddateField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_noticedate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
       Fi2Element("noticedate")> _
       Public Property NoticeDate() As Nullable(Of Date)
           Get
               Return Me.fi2lease_noticedateField
           End Get
           Set(ByVal value As Nullable(Of Date))
               Me.fi2lease_noticedateField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_terminateddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("terminateddate")> _
       Public Property TerminatedDate() As Nullable(Of Date)
           Get
               Return Me.fi2lease_terminateddateField
           End Get
           Set(ByVal value As Nullable(Of Date))
               Me.fi2lease_terminateddateField = value
           End Set
       End Property

       ''' <summary>
       ''' The XmlSerializer element is named "fi2lease_noticetatus" while the Fi2 tag says
       ''' "noticestatus". The two formats use these spellings independently, so changing one does
       ''' not affect the other.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2lease_noticetatus", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
        Fi2Element("noticestatus")> _
       Public Property NoticeStatus() As [Class]
           Get
               Return Me.fi2lease_noticetatusField
           End Get
           Set(ByVal value As [Class])
               Me.fi2lease_noticetatusField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_renewaldate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("renewaldate")> _
       Public Property RenewalDate() As Nullable(Of Date)
           Get
               Return Me.fi2lease_renewaldateField
           End Get
           Set(ByVal value As Nullable(Of Date))
               Me.fi2lease_renewaldateField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2lease_termreason", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
       Fi2Element("termreason")> _
       Public Property TermReason() As [Class]
           Get
               Return Me.fi2lease_termreasonField
           End Get
           Set(ByVal value As [Class])
               Me.fi2lease_termreasonField = value
           End Set
       End Property

       ''' <summary>
       ''' A value such as "3" is written unchanged. A non-numeric string would still be stored,
       ''' because this setter does not validate.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2lease_noticetime", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer"), _
        Fi2Element("noticetime")> _
       Public Property NoticeTime() As String
           Get
               Return Me.fi2lease_noticetimeField
           End Get
           Set(ByVal value As String)
               Me.fi2lease_noticetimeField = value
           End Set
       End Property

       ''' <summary>
       ''' Created eagerly, so each debit group becomes a repeated fi2lease_debitgroup element, and
       ''' an empty list writes none.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2lease_debitgroup", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
        Fi2Collection("", "debitgroup")> _
       Public Property DebitGroups() As DebitGroupCollection
           Get
               Return Me.fi2lease_debitgroupField
           End Get
           Set(ByVal value As DebitGroupCollection)
               Me.fi2lease_debitgroupField = value
           End Set
       End Property
   End Class

   Public Class LeaseContractCollection
       Inherits Fi2ObjectCollection(Of LeaseContract)

   End Class

   ''' <summary>
   ''' Method record, tagged "method". Its XmlSerializer Order values 100, 110, 120 and 130 fix its
   ''' own elements in declaration order: work description, estimated cost, status, then owners.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("method")> _
Public Class Method
       Inherits NamedStandardBase

       Private fi2method_workdescrField As String

       ''' <summary>
       ''' Starts as Nothing, so a method without an estimate has no cost object at all rather than
       ''' a zero amount.
       ''' </summary>
       Private fi2method_estcostField As CurrencyValue

       Private fi2method_statusField As [Class]

       ''' <summary>
       ''' Created eagerly and filled with ObjectOwner entries, each of which holds one [Class].
       ''' </summary>
       Private fi2method_ownerField As New ObjectOwnerCollection

       <System.Xml.Serialization.XmlElementAttribute("fi2method_workdescr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100), Fi2Element("workdescr", 100)> _
       Public Property WorkDescription() As String
           Get
               Return Me.fi2method_workdescrField
           End Get
           Set(ByVal value As String)
               Me.fi2method_workdescrField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2method_estcost", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110), Fi2Element("estcost")> _
       Public Property EstCost() As CurrencyValue
           Get
               Return Me.fi2method_estcostField
           End Get
           Set(ByVal value As CurrencyValue)
               Me.fi2method_estcostField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2method_status", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120), Fi2Element("status")> _
       Public Property Status() As [Class]
           Get
               Return Me.fi2method_statusField
           End Get
           Set(ByVal value As [Class])
               Me.fi2method_statusField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2method_owner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130), Fi2Collection("", "owner")> _
       Public Property Owners() As ObjectOwnerCollection
           Get
               Return Me.fi2method_ownerField
           End Get
           Set(ByVal value As ObjectOwnerCollection)
               Me.fi2method_ownerField = value
           End Set
       End Property
   End Class

   Public Class MethodCollection
       Inherits Fi2ObjectCollection(Of Method)

   End Class

   ''' <summary>
   ''' Adds nothing to NamedAndDescribedStandardBase apart from its "missiondescr" tag.
   ''' </summary>
   <Fi2Serializable("missiondescr")> _
Public Class MissionDescr
       Inherits NamedAndDescribedStandardBase

   End Class

   Public Class MissionDescrCollection
       Inherits Fi2ObjectCollection(Of MissionDescr)
   End Class

''' <summary>
''' Object-link record, tagged "objectlink". It groups classes, a guid string, ids, descriptions and
''' a link value that ties records together.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("objectlink")> _
Public Class ObjectLink
       Inherits ObjectBase

       Private fi2objectlink_classField As New ClassCollection

       ''' <summary>
       ''' Backs the Guid property as plain text, not as a System.Guid, so any string is kept
       ''' verbatim.
       ''' </summary>
       Private fi2objectlink_giudField As String

       Private fi2objectlink_idsField As New IdCollection

       Private fi2objectlink_descrField As New System.Collections.ObjectModel.Collection(Of String)

       Private fi2objectlink_linkField As LinkTypeString

       ''' <summary>
       ''' This property's name is the same as its XML element name, and it is the only property
       ''' here without a shorter alias.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2objectlink_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "class", 100)> _
       Public Property fi2objectlink_class() As ClassCollection
           Get
               Return Me.fi2objectlink_classField
           End Get
           Set(ByVal value As ClassCollection)
               Me.fi2objectlink_classField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2objectlink_guid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
       Fi2Element("guid")> _
       Public Property Guid() As String
           Get
               Return Me.fi2objectlink_giudField
           End Get
           Set(ByVal value As String)
               Me.fi2objectlink_giudField = value
           End Set
       End Property

       ''' <summary>
       ''' Uses the same wrapper layout as Index.Ids: one fi2objectlink_ids element containing
       ''' fi2_id items, mirrored by the Fi2 "ids"/"fi2_id" pair.
       ''' </summary>
       <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
        System.Xml.Serialization.XmlArrayAttribute("fi2objectlink_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
        Fi2CollectionAttribute("ids", "fi2_id")> _
       Public Property Ids() As IdCollection
           Get
               Return Me.fi2objectlink_idsField
           End Get
           Set(ByVal value As IdCollection)
               Me.fi2objectlink_idsField = value
           End Set
       End Property

       <System.Xml.Serialization.XmlElementAttribute("fi2objectlink_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Collection("", "descr")> _
       Public Property Descriptions() As System.Collections.ObjectModel.Collection(Of String)
           Get
               Return Me.fi2objectlink_descrField
           End Get
           Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
               Me.fi2objectlink_descrField = value
           End Set
       End Property

       ''' <summary>
       ''' Starts as Nothing because LinkTypeString is not created with the object.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("fi2objectlink_link", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("link")> _
       Public Property Link() As LinkTypeString
           Get
               Return Me.fi2objectlink_linkField
           End Get
           Set(ByVal value As LinkTypeString)
               Me.fi2objectlink_linkField = value
           End Set
       End Property

   End Class

   Public Class ObjectLinkCollection
       Inherits Fi2ObjectCollection(Of ObjectLink)

   End Class

   ''' <summary>
   ''' Owner entry, tagged "objowner". Its only own data is a single classification, which starts as
   ''' Nothing.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("objowner")> _
Public Class ObjectOwner
       Inherits ObjectBase

       Private fi2objowner_classField As [Class]

       <System.Xml.Serialization.XmlElementAttribute("fi2objowner_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("class")> _
       Public Property [Class]() As [Class]
           Get
               Return Me.fi2objowner_classField
           End Get
           Set(ByVal value As [Class])
               Me.fi2objowner_classField = value
           End Set
       End Property
   End Class

   Public Class ObjectOwnerCollection
       Inherits Fi2ObjectCollection(Of ObjectOwner)

   End Class

#Region " ORGANIZATION "

   ''' <summary>
   ''' Organization record, tagged "organization". Address starts as Nothing and is written as the
   ''' fi2organization_address element at XmlSerializer Order 100.
   ''' </summary>
   <System.SerializableAttribute(), _
   Fi2Serializable("organization")> _
Public Class Organization
       Inherits NamedStandardBase

       Private mAddress As Address

	<System.Xml.Serialization.XmlElement("fi2organization_address", Order:=100), _
        Fi2Element("address", 100)> _
       Public Property Address() As Address
           Get
               Return mAddress
           End Get
           Set(ByVal value As Address)
               mAddress = value
           End Set
       End Property
   End Class

   Public Class OrganizationCollection
       Inherits Fi2ObjectCollection(Of Organization)

   End Class

   ''' <summary>
   ''' Unlike Actor, which builds its Partner eagerly, this class leaves Partner as Nothing until a
   ''' caller assigns one.
   ''' </summary>
   <Fi2Serializable("orgpartner")> _
   Public Class OrgPartner
       Inherits StandardBase

       Private mPartner As Partner

       <System.Xml.Serialization.XmlElement("fi2orgpartner_partner", Order:=100), _
               Fi2Element("partner", 100)> _
       Public Property Partner() As Partner
           Get
               Return mPartner
           End Get
           Set(ByVal value As Partner)
               mPartner = value
           End Set
       End Property

   End Class

   Public Class OrgPartnerCollection
       Inherits Fi2ObjectCollection(Of OrgPartner)

   End Class


#End Region

   ''' <summary>
   ''' Adds nothing to NamedAndDescribedStandardBase apart from its "outcomemeasure" tag.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
Fi2Serializable("outcomemeasure"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class OutcomeMeasure
       Inherits NamedAndDescribedStandardBase

   End Class

   ''' <summary>
   ''' Adds no members, so every list behaviour comes from Fi2ObjectCollection(Of OutcomeMeasure).
   ''' </summary>
   Public Class OutcomeMeasureCollection
       Inherits Fi2ObjectCollection(Of OutcomeMeasure)

   End Class
