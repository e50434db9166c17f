Imports System.Collections.ObjectModel
Imports System.Xml.Schema
Imports System.Xml.Serialization

''' <summary> Represents a partner. </summary>
''' <remarks>FI2 element: fi2_part.</remarks>
<Serializable()> _
<Fi2Serializable("part")> _
<System.ComponentModel.DesignerCategory("code")> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class Partner
    Inherits ObjectBase

#Region "Public Accessors"
    ''' <summary>Gets or sets fi2_ids.</summary>
    <Fi2Collection("ids", "fi2_id", 100)> _
    <XmlArray("fi2part_ids", Form:=XmlSchemaForm.Unqualified)> _
    <XmlArrayItem("fi2_id", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Ids As New IdCollection

    ''' <summary>Gets or sets fi2_sysids.</summary>
    <XmlArray("fi2part_sysids", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("sysids", "fi2_sysid")> _
    <XmlArrayItem("fi2_sysid", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property SysIds As New SysIdCollection

    ''' <summary>Gets or sets fi2_class.</summary>
    <XmlElement("fi2part_class", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "class")> _
    Public Property Classes As New ClassCollection

    ''' <summary>Gets or sets fi2_name.</summary>
    <Fi2Element("name")> _
    <XmlElement("fi2part_name", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Name As String

    ''' <summary>Gets or sets fi2_fullname.</summary>
    <XmlElement("fi2part_fullname", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("fullname")> _
    Public Property FullName As String

    ''' <summary>Gets or sets fi2_reference.</summary>
    <XmlElement("fi2part_reference", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("reference")> _
    Public Property Reference As String

    ''' <summary>Gets or sets fi2_orgidcode.</summary>
    <Fi2Element("orgidcode")> _
    <XmlElement("fi2part_orgidcode", Form:=XmlSchemaForm.Unqualified)> _
    Public Property OrgIdCode As String

    ''' <summary>Gets or sets fi2_tel.</summary>
    <XmlElement("fi2part_tel", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("tel")> _
    Public Property Tel As String

    ''' <summary>Gets or sets fi2_mobtel.</summary>
    <Fi2Element("mobtel")> _
    <XmlElement("fi2part_mobtel", Form:=XmlSchemaForm.Unqualified)> _
    Public Property MobTel As String

    ''' <summary>Gets or sets fi2_fax.</summary>
    <XmlElement("fi2part_fax", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("fax")> _
    Public Property Fax As String

    ''' <summary>Gets or sets fi2_email.</summary>
    <Fi2Element("email")> _
    <XmlElement("fi2part_email", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Email As String

    ''' <summary>Gets or sets fi2_web.</summary>
    <XmlElement("fi2part_web", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("web")> _
    Public Property Web As String

    ''' <summary>Gets or sets fi2_address.</summary>
    <XmlElement("fi2part_address", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "address")> _
    Public Property Addresses As New AddressCollection

    ''' <summary>Gets or sets fi2_contact.</summary>
    <XmlElement("fi2part_contact", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("contact")> _
    Public Property Contact As Contact

#End Region 'Public Accessors
End Class

''' <summary>Collection of partner elements.</summary>
Public Class PartnerCollection
    Inherits Fi2ObjectCollection(Of Partner)
    ''' <summary>
    ''' This constructor matches the one Visual Basic would supply anyway, since no other
    ''' constructor is declared. It makes sure a PartnerCollection can still be created without
    ''' arguments if a constructor with parameters is added later. It calls MyBase.New()
    ''' implicitly, so Fi2ObjectCollection(Of Partner) must keep an accessible parameterless
    ''' constructor for this to compile.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>Collection of all actor elements.</summary>
Public Class ActorCollection
    Inherits Fi2ObjectCollection(Of Actor)
End Class


#Region "Geometric primitives"

''' <summary>A point.</summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
<System.ComponentModel.DesignerCategory("code")> _
Public Class Point
#Region "Public Properties"
    ''' <summary>The identity of the point.</summary>
    ''' <value>@identity in FI2XML</value>
    <Fi2Attribute("identity")> _
    Public Property Identity As String

    ''' <summary>The guid of the point.</summary>
    ''' <value>@guid in FI2XML</value>
    <Fi2Attribute("guid")> _
    Public Property Guid As String

    ''' <summary>The unit of the coordinates.</summary>
    ''' <value>@unit in FI2XML</value>
    <Fi2Attribute("unit")> _
    Public Property Unit As String

    ''' <summary>The x coordinate of the point.</summary>
    ''' <value>@x in FI2XML</value>
    <Fi2Attribute("x")> _
    Public Property X As Double?

    ''' <summary>The y coordinate of the point.</summary>
    ''' <value>@y in FI2XML</value>
    <Fi2Attribute("y")> _
    Public Property Y As Double?

    ''' <summary>The z coordinate of the point.</summary>
    ''' <value>@z in FI2XML</value>
    <Fi2Attribute("z")> _
    Public Property Z As Double?

    ''' <summary>The text content of the point.</summary>
    <Fi2Text()> _
    Public Property Value As String

#End Region 'Public Properties

End Class

''' <summary>A collection of point elements.</summary>
Public Class PointCollection
    Inherits Collection(Of Point)
End Class

#End Region 'Geometry Primitives

''' <summary> Represents a process. Processes can be used in contract templates. </summary> 
''' <remarks>FI2 element: fi2_process. Child of fi2_ctmcatalog  Children: fi2_ids, fi2_sysids, fi2_class, fi2_name, fi2_fullname, fi2_reference, fi2_owner, fi2_descr, fi2_estcost and fi2_status</remarks>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
<Fi2Serializable("process")> _
<System.ComponentModel.DesignerCategory("code")> _
Public Class Process
    Inherits NamedStandardBase

#Region "Public Accessors"

    ''' <summary>Gets or sets fi2_owner</summary>
    ''' <remarks>Child of fi2_process.</remarks>
    <XmlElement("fi2process_owner", Form:=XmlSchemaForm.Unqualified, Order:=110)> _
    <Fi2Collection("", "owner", 100)> _
    Public Property Owners As New ObjectOwnerCollection

    ''' <summary>Gets or sets fi2_descr</summary>
    ''' <remarks>Child of fi2_process and fi2_property. A Long_String. A string in a specific language. </remarks>
    <XmlElement("fi2process_descr", Form:=XmlSchemaForm.Unqualified, Order:=120)> _
    <Fi2Element("descr")> _
    Public Property Description() As String

    ''' <summary>Gets or sets fi2_estcost</summary>
    ''' <remarks>Child of fi2_process. An element of type fi2_currencyvalue.</remarks>
    ''' <seealso cref="Galberix.Fi2express.CurrencyValue"/>
    <XmlElement("fi2process_estcost", Form:=XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("estcost")> _
    Public Property EstCost As CurrencyValue

    ''' <summary>Gets or sets fi2_status</summary>
    ''' <remarks>Child of fi2_process. An element of type fi2_class.</remarks>
    ''' <seealso cref="Galberix.Fi2express.Class"/>
    <XmlElement("fi2process_status", Form:=XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("status")> _
    Public Property Status As [Class]

#End Region 'Public Accessors

End Class

''' <summary> Collection of process elements. </summary>
Public Class ProcessCollection
    Inherits Fi2ObjectCollection(Of Process)
End Class

''' <summary> Represents a processinstance.</summary> 
''' <remarks>FI2 element: fi2_processinstance. Child of fi2_procinst and fi2_occatalog. Children: fi2_ids, fi2_sysids, fi2_class, fi2_name, fi2_fullname, fi2_reference, fi2_owner, fi2_descr, fi2_estcost and fi2_actcost.</remarks>
<Serializable()> _
<Fi2Serializable("processinstance")> _
Public Class ProcessInstance
    Inherits NamedAndDescribedStandardBase
#Region "Public Accessors"
    ''' <summary>Gets or set fi2_actcost.</summary>
    ''' <remarks>Child of fi2_processinstance. An element of type fi2_currencyvalue.</remarks>
    ''' <seealso cref="Galberix.Fi2express.CurrencyValue"/>
    <XmlElement("fi2processinstance_actcost", Order:=100)> _
    <Fi2Element("actcost", 100)> _
    Public Property ActCost As CurrencyValue

#End Region 'Public Accessors
End Class

''' <summary>Collection of processinstance elements</summary>
Public Class ProcessInstanceCollection
    Inherits Fi2ObjectCollection(Of ProcessInstance)
End Class


''' <summary> Represents a property record. </summary> 
''' <remarks>FI2 element: fi2_prop. Child of fi2_razo and fi2_pltcatalog. Children: fi2_ids, fi2_sysids, fi2_class, fi2_name, fi2_fullname, fi2_reference, fi2_name2, fi2_county, fi2_municipal, fi2_parish, fi2_area, fi2_address, fi2_region, fi2_function, fi2_vatshare, fi2_shape.</remarks>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
<Fi2Serializable("prop")> _
<System.ComponentModel.DesignerCategory("code")> _
Public Class [Property]
    Inherits StandardBase

    ''' <summary>
    ''' XmlSerializer, which the Xml attributes on this class target, can only create the type
    ''' through a public parameterless constructor. Keep this one public even if constructors
    ''' with parameters are added, because declaring any other constructor stops Visual Basic
    ''' from supplying the default one. Before this body runs, MyBase.New() is called implicitly
    ''' and then the field initializers run. So Names, Names2, Areas, Addresses and Shapes are
    ''' already empty, non-null collections here, and code added to this body may add to them
    ''' directly.
    ''' </summary>
    Public Sub New()

    End Sub


#Region "Public Accessors"
    ''' <summary>Gets or sets fi2_name.</summary>
    ''' <remarks>Child of fi2_prop. An element of type fi2_langstringcollection.</remarks>
    ''' <seealso cref="Galberix.Fi2express.LangStringCollection"/>
    <Fi2Collection("", "name", 80)> _
    Public Property Names As New LangStringCollection

    ''' <summary>Gets or sets the land register name (fi2_name2).</summary>
    ''' <remarks>Child of fi2_prop. An element of type fi2_langstringcollection.</remarks>
    ''' <seealso cref="Galberix.Fi2express.LangStringCollection"/>
    <XmlElement("fi2prop_name2", Form:=XmlSchemaForm.Unqualified, Order:=85)> _
    <Fi2Collection("", "name2", 85)> _
    Public Property Names2 As New LangStringCollection


    ''' <summary> Gets or sets fi2_descr </summary>
    ''' <remarks>Child of fi2_prop. The value of fi2_descr is of type long_string
    ''' ("string in a specific language").</remarks>
    <Fi2Element("descr", 90)> _
    Public Property Description() As LangString

    ''' <summary> Gets or sets fi2_county </summary>
    ''' <remarks>Child of fi2_prop.</remarks>
    <Fi2Element("county", 130)> _
    <XmlElement("fi2prop_county", Form:=XmlSchemaForm.Unqualified, Order:=130)> _
    Public Property County() As String

    ''' <summary> Gets or sets the full name of fi2_municipal </summary>
    ''' <remarks>Child of fi2_prop. The value of fi2_municipal is of type long_string ("string in a specific language"). If str_lang.xml_lang is not used, the language of the fi2_lang element is assumed.</remarks>
    <XmlElement("fi2prop_municipal", Form:=XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("municipal", 140)> _
    Public Property Municipality() As String

    ''' <summary> Gets or sets fi2_parish </summary>
    ''' <remarks>Child of fi2_prop. The value of fi2_parish is of type long_string ("string in a specific language"). If str_lang.xml_lang is not used, the language of the fi2_lang element is assumed.</remarks>
    <Fi2Element("parish", 150)> _
    <XmlElement("fi2prop_parish", Form:=XmlSchemaForm.Unqualified, Order:=150)> _
    Public Property Parish() As String

    ''' <summary> Gets or sets fi2_region </summary>
    ''' <remarks>Child of fi2_prop. The value of fi2_region is of type long_string ("string in a specific language"). If str_lang.xml_lang is not used, the language of the fi2_lang element is assumed.</remarks>
    <XmlElement("fi2prop_region", Form:=XmlSchemaForm.Unqualified, Order:=160)> _
    <Fi2Element("region")> _
    Public Property Region() As String


    ''' <summary> Gets or sets fi2_function </summary>
    ''' <remarks>Child of fi2_prop. The value of fi2_function is of type long_string ("string in a specific language"). If str_lang.xml_lang is not used, the language of the fi2_lang element is assumed.</remarks>
    <XmlElement("fi2prop_function", Form:=XmlSchemaForm.Unqualified, Order:=170)> _
    <Fi2Element("function")> _
    Public Property [Function]() As String

    ''' <summary> Gets or sets fi2_vatshare </summary>
    ''' <remarks>Child of fi2_prop.</remarks>
    <XmlElement("fi2prop_vatshare", Form:=XmlSchemaForm.Unqualified, Order:=180)> _
    <Fi2Element("vatshare")> _
    Public Property VatShare() As Double?

#End Region 'Public Accessors
    ''' <summary> Gets or sets fi2_area </summary>
    ''' <remarks>Child of fi2_prop. An element of type fi2_area.</remarks>
    <XmlElement("fi2prop_area", Form:=XmlSchemaForm.Unqualified, Order:=190)> _
    <Fi2Collection("", "area")> _
    Public Property Areas() As New AreaCollection


    ''' <summary> Gets or sets fi2_address </summary>
    ''' <remarks>Child of fi2_prop and fi2_facility. An element of type fi2_address_defined.</remarks>
    <Fi2Collection("", "address")> _
    <XmlElement("fi2prop_address", Form:=XmlSchemaForm.Unqualified, Order:=200)> _
    Public Property Addresses As New AddressCollection

    ''' <summary> Gets or sets fi2_shape </summary>
    ''' <remarks>Child of fi2_dsc, fi2_contr, fi2_item and fi2_prop. An element of type fi2_shape.</remarks>
    <XmlElement("fi2prop_shape", Form:=XmlSchemaForm.Unqualified, Order:=210)> _
    <Fi2Collection("", "shape")> _
    Public Property Shapes() As New ShapeCollection

End Class

''' <summary> Collection of property elements </summary>
Public Class PropertyCollection
    Inherits Fi2ObjectCollection(Of [Property])
End Class

''' <summary> Represents a property contract.</summary> 
''' <remarks>FI2 element: fi2_propertycontract. Child of fi2_propcontr.</remarks>
<Fi2Serializable("propcontr")> _
Public Class PropertyContract
    Inherits StandardBase

#Region "Public Accessors"
    ''' <summary> Gets or sets fi2_descr </summary>
    ''' <remarks>Child of fi2_propertycontract. The value of fi2_descr is a long_string. </remarks>
    <Fi2Element("descr")> _
    <XmlElement("fi2propcontr_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Description() As String

#End Region 'Public Accessors

    ''' <summary> Gets or sets fi2_actor </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_actor.</remarks>
    <Fi2Collection("", "actor", 100)> _
    <XmlElement("fi2propcontr_actor", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Actors() As New ActorCollection

    ''' <summary> Gets or sets fi2_property </summary>
    ''' <remarks>Child of fi2_propertycontract, fi2_rent, fi2_cmn and fi2_occ. An element of type fi2_string.</remarks>
    <Fi2Collection("", "property")> _
    <XmlElement("fi2propcontr_property", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Properties() As New Collection(Of String)

    ''' <summary> Gets or sets fi2_price </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_currencyvalue.</remarks>
    ''' <seealso cref="Galberix.Fi2express.CurrencyValue"/>
    <XmlElement("fi2propcontr_price", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("price")> _
    Public Property Price() As CurrencyValue

    ''' <summary> Gets or sets fi2_possdate </summary>
    ''' <remarks>Child of fi2_propertycontract.  An element of type fi2_datetime_standard.</remarks>
    <Fi2Element("possdate")> _
    <XmlElement("fi2propcontr_possdate", Form:=XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property PossDate() As Date?

    ''' <summary> Gets or sets fi2_cond </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <Fi2Collection("", "cond")> _
    <XmlElement("fi2propcontr_cond", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Conditions() As New Collection(Of String)


    ''' <summary> Gets or sets fi2_liability </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <XmlElement("fi2propcontr_liability", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("liability")> _
    Public Property Liability() As String

    ''' <summary> Gets or sets fi2_rights </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <XmlElement("fi2propcontr_rights", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("rights")> _
    Public Property Rights() As String

    ''' <summary> Gets or sets fi2_paymentdate </summary>
    ''' <remarks>Child of fi2_propertycontract.  An element of type fi2_datetime_standard.</remarks>
    <XmlElement("fi2propcontr_paymentdate", Form:=XmlSchemaForm.Unqualified, DataType:="date")> _
    <Fi2Element("paymentdate")> _
    Public Property PaymentDate() As Date?

    ''' <summary> Gets or sets fi2_security </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <Fi2Element("security")> _
    <XmlElement("fi2propcontr_security", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Security() As String

    ''' <summary> Gets or sets fi2_adjustment </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <Fi2Element("adjustment")> _
    <XmlElement("fi2propcontr_adjustment", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Adjustment() As String

    ''' <summary> Gets or sets fi2_fire </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <XmlElement("fi2propcontr_fire", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("fire")> _
    Public Property Fire() As String

    ''' <summary> Gets or sets fi2_stampduty </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <Fi2Element("stampduty")> _
    <XmlElement("fi2propcontr_stampduty", Form:=XmlSchemaForm.Unqualified)> _
    Public Property StampDuty() As String

    ''' <summary> Gets or sets fi2_annulment </summary>
    ''' <remarks>Child of fi2_propertycontract. An element of type fi2_string.</remarks>
    <XmlElement("fi2propcontr_annulment", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("annulment")> _
    Public Property Annulment() As String

End Class

''' <summary> Collection of all propertycontract elements </summary>
Public Class PropertyContractCollection
    Inherits Fi2ObjectCollection(Of PropertyContract)
End Class

''' <summary> Represents property owner. </summary>
''' <remarks>FI2 element: fi2_propertyowner. Child of fi2_fast and fi2_pltcatalog. Children: fi2_ids, fi2_sysids, fi2_class, fi2_name, fi2_fullname, fi2_reference, fi2_share and fi2_partner.</remarks>
<Fi2Serializable("propertyowner")> _
Public Class PropertyOwner
    Inherits StandardBase

    ''' <summary> Gets or sets fi2_share </summary>
    ''' <remarks>Child of fi2_propertyowner.</remarks>
    <Fi2Element("share", 100)> _
    <XmlElement("fi2propowner_share", Form:=XmlSchemaForm.Unqualified, Order:=100)> _
    Public Property Share As Double?

    ''' <summary> Gets or sets fi2_partner</summary>
    ''' <remarks>Child of fi2_propertyowner. An element of type fi2_partner.</remarks>
    ''' <seealso cref="Galberix.Fi2express.Partner"/>
    <Fi2Element("partner")> _
    <XmlElement("fi2propowner_partner", Form:=XmlSchemaForm.Unqualified, Order:=110)> _
    Public Property Partner As Partner

End Class

''' <summary> Collection of propertyowner elements.</summary>
Public Class PropertyOwnerCollection
    Inherits Fi2ObjectCollection(Of PropertyOwner)

End Class

''' <summary> Represents a purchcontract record. A purchcontract can have its own actors or the actors of the parent propcontr can be used.<br />See also the remarks of class Actor.</summary>
''' <remarks>FI2 element: fi2_purchcontract. Child of fi2_propcontr and fi2_fast.</remarks>
<Fi2Serializable("purchcontract")> _
Public Class PurchContract
    Inherits StandardBase

#Region "Public Properties"

    ''' <summary> Gets or sets fi2_actor</summary>
    ''' <remarks>Child of fi2_sapar, fi2_ocpar, fi2_propcontr and fi2_purchcontract. An element of type fi2_actor.</remarks>
    <Fi2Collection("", "actor", 100)> _
    <XmlElement("fi2purchcontract_actor", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Actors As New ActorCollection


    ''' <summary> Gets or sets fi2_initialdate </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_datetime_standard.</remarks>
    <Fi2Element("initialdate", 110)> _
    <XmlElement("fi2purchcontract_initialdate", Form:=XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property InitialDate As Date?

    ''' <summary> Gets or sets fi2_closingdate </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_datetime_standard.</remarks>
    <Fi2Element("closingdate")> _
    <XmlElement("fi2purchcontract_closingdate", Form:=XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property ClosingDate As Date?

    ''' <summary> Gets or sets fi2_notice </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <XmlElement("fi2purchcontract_notice", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("notice")> _
    Public Property Notice() As String

    ''' <summary> Gets or sets fi2_extension </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <XmlElement("fi2purchcontract_extension", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("extension")> _
    Public Property Extension() As String

    ''' <summary> Gets or sets fi2_noticestatus </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_class.</remarks>
    ''' <seealso cref="Galberix.Fi2express.Class"/>
    <XmlElement("fi2purchcontract_noticestatus", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("noticestatus")> _
    Public Property NoticeStatus() As [Class]

    ''' <summary> Gets or sets fi2_index_descr </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <Fi2Element("index_descr")> _
    <XmlElement("fi2purchcontract_index_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property IndexDescription() As String

    ''' <summary> Gets or sets fi2_followupdate </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_datetime_standard.</remarks>
    <XmlElement("fi2purchcontract_followupdate", Form:=XmlSchemaForm.Unqualified, DataType:="date")> _
    <Fi2Element("followupdate")> _
    Public Property FollowupDate As Date?

    ''' <summary>Gets or sets description of purchase element.</summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_long_string.</remarks>
    <Fi2Element("descr")> _
    <XmlElement("fi2purchcontract_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Description As String

    ''' <summary> Gets or sets fi2_commonname </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string. </remarks>
    <XmlElement("fi2purchcontract_commonname", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("commonname")> _
    Public Property CommonName() As String

    ''' <summary> Gets or sets fi2_warranty_descr </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <XmlElement("fi2purchcontract_warranty_descr", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("warranty_descr")> _
    Public Property WarrantyDescription() As String

    ''' <summary> Gets or sets fi2_del_descr</summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <Fi2Element("del_descr")> _
    <XmlElement("fi2purchcontract_del_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property DelDescription() As String


    ''' <summary> Gets or sets fi2_paymentterm </summary>
    ''' <remarks>Child of fi2_purchcontract. An element of type fi2_short_string.</remarks>
    <Fi2Element("paymentterm")> _
    <XmlElement("fi2purchcontract_paymentterm", Form:=XmlSchemaForm.Unqualified)> _
    Public Property PaymentTerm() As String


#End Region 'Public Properties

End Class

''' <summary> Collection of purchcontract elements.</summary>
Public Class PurchContractCollection
    Inherits Fi2ObjectCollection(Of PurchContract)
End Class

''' <summary> Represents a qualification. </summary>
''' <remarks>FI2 element: fi2_qualification. Child of fi2_quica. Children: fi2_ids, fi2_sysids, fi2_class, fi2_name, fi2_fullname, fi2_reference, fi2_initialdate, fi2_closingdate, fi2_descr, fi2_specialty, fi2_certificateid.</remarks>
<Fi2Serializable("qualification")> _
Public Class Qualification
    Inherits DescribedStandardBase

#Region "Public Properties"
    ''' <summary>Gets or sets fi2_initialdate</summary>
    ''' <remarks>Child of fi2_qualification. An element of type fi2_datetime_standard.</remarks>
    <XmlElement("fi2qualification_initialdate", Form:=XmlSchemaForm.Unqualified, DataType:="date", Order:=110)> _
    <Fi2Element("initialdate", 100)> _
    Public Property InitialDate As Date?

    ''' <summary>Gets or sets fi2_closingdate</summary>
    ''' <remarks>Child of fi2_qualification. An element of type fi2_datetime_standard.</remarks>
    <Fi2Element("closingdate")> _
    <XmlElement("fi2qualification_closingdate", Form:=XmlSchemaForm.Unqualified, DataType:="date", Order:=120)> _
    Public Property ClosingDate As Date?

    ''' <summary>Gets or sets fi2_specialty</summary>
    ''' <remarks>Child of fi2_qualification. An element of type fi2_string.</remarks>
    <XmlElement("fi2qualification_specialty", Form:=XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("specialty")> _
    Public Property Specialty As String

    ''' <summary>Gets or sets fi2_certificateid.</summary>
    ''' <remarks>Child of fi2_qualification. An element of type fi2_short_string.</remarks>
    <XmlElement("fi2qualification_certificateid", Form:=XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("certificateid")> _
    Public Property CertificateId() As String


#End Region 'Public Properties

End Class

''' <summary>Collection of qualification elements.</summary>
Public Class QualificationCollection
    Inherits Fi2ObjectCollection(Of Qualification)
End Class
