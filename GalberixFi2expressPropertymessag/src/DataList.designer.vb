Imports Galberix.Fi2express

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DataList
    
    Private fi2leasecontractlistField As LeaseContractCollection
    
    Private fi2propertycontractlistField As PropertyContractCollection
    
    Private fi2salecontractlistField As SaleContractCollection
    
    Private fi2purchcontractlistField As PurchContractCollection
    
    Private fi2employmentcontractlistField As EmploymentContractCollection
    
    Private fi2visionlistField As VisionCollection
    
    Private fi2businessidealistField As BusinessIdeaCollection
    
    Private fi2strategylistField As StrategyCollection
    
    Private fi2outcomemeasurelistField As OutcomeMeasureCollection
    
    Private fi2goallistField As GoalCollection
    
    Private fi2activityplanlistField As ActivityPlanCollection
    
    Private fi2indicatorlistField As IndicatorCollection
    
    Private fi2indicatortypelistField As IndicatorTypeCollection
    
    Private fi2indicatorclasslistField As IndicatorClassCollection
    
    Private fi2organizationlistField As OrganizationCollection
    
    Private fi2orgpartnerlistField As OrgPartnerCollection
    
    Private fi2tasklistField As TaskCollection
    
    Private fi2functionlistField As FunctionCollection
    
    Private fi2qualificationlistField As QualificationCollection
    
    Private fi2activityeventlistField As ActivityEventCollection
    
    Private fi2processinstancelistField As ProcessInstanceCollection
    
    Private fi2processlistField As ProcessCollection
    
    Private fi2resuseratelistField As ResUseRateCollection
    
    Private fi2activityarealistField As ActivityAreaCollection
    
    Private fi2activityperflistField As ActivityPerfCollection
    
    Private fi2methodlistField As MethodCollection
    
    Private fi2resourcerecipelistField As ResourceRecipeCollection
    
    Private fi2constructcomplexlistField As ConstructComplexCollection
    
    Private fi2propertylistField As PropertyCollection
    
    Private fi2equipmentlistField As EquipmentCollection
    
    Private fi2cadestrialbuildinglistField As CadestrialBuildingCollection
    
    Private fi2structurelistField As StructureCollection
    
    Private fi2spacelistField As SpaceCollection
    
    Private fi2spatisystemlistField As SpatiSystemCollection
    
    Private fi2floorlistField As FloorCollection
    
    Private fi2elementlistField As ElementCollection
    
    Private fi2elementcomponentlistField As ElementComponentCollection
    
    Private fi2userlistField As UserCollection
    
    Private fi23dpropertyspacelistField As ThreeDPropertySpaceCollection
    
    Private fi2propertyownerlistField As PropertyOwnerCollection
    
    Private fi2valueunitlistField As ValueUnitCollection
    
    Private fi2assessmentunitlistField As AssessmentUnitCollection
    
    Private fi2facilityuselistField As FacilityUseCollection
    
    Private fi2activitylistField As ActivityCollection
    
    Private fi2activityspacelistField As ActivitySpaceCollection
    
    Private fi2descrlistField As DescrCollection
    
    Private fi2missiondescrlistField As MissionDescrCollection
    
    Public Sub New()
        MyBase.New
        Me.fi2leasecontractlistField = New LeaseContractCollection()
        Me.fi2propertycontractlistField = New PropertyContractCollection()
        Me.fi2salecontractlistField = New SaleContractCollection()
        Me.fi2purchcontractlistField = New PurchContractCollection()
        Me.fi2employmentcontractlistField = New EmploymentContractCollection()
        Me.fi2visionlistField = New VisionCollection()
        Me.fi2businessidealistField = New BusinessIdeaCollection()
        Me.fi2strategylistField = New StrategyCollection()
        Me.fi2outcomemeasurelistField = New OutcomeMeasureCollection()
        Me.fi2goallistField = New GoalCollection()
        Me.fi2activityplanlistField = New ActivityPlanCollection()
        Me.fi2indicatorlistField = New IndicatorCollection()
        Me.fi2indicatortypelistField = New IndicatorTypeCollection()
        Me.fi2indicatorclasslistField = New IndicatorClassCollection()
        Me.fi2organizationlistField = New OrganizationCollection()
        Me.fi2orgpartnerlistField = New OrgPartnerCollection()
        Me.fi2tasklistField = New TaskCollection()
        Me.fi2functionlistField = New FunctionCollection()
        Me.fi2qualificationlistField = New QualificationCollection()
        Me.fi2activityeventlistField = New ActivityEventCollection()
        Me.fi2processinstancelistField = New ProcessInstanceCollection()
        Me.fi2processlistField = New ProcessCollection()
        Me.fi2resuseratelistField = New ResUseRateCollection()
        Me.fi2activityarealistField = New ActivityAreaCollection()
        Me.fi2activityperflistField = New ActivityPerfCollection()
        Me.fi2methodlistField = New MethodCollection()
        Me.fi2resourcerecipelistField = New ResourceRecipeCollection()
        Me.fi2constructcomplexlistField = New ConstructComplexCollection()
        Me.fi2propertylistField = New PropertyCollection()
        Me.fi2equipmentlistField = New EquipmentCollection()
        Me.fi2cadestrialbuildinglistField = New CadestrialBuildingCollection()
        Me.fi2structurelistField = New StructureCollection()
        Me.fi2spacelistField = New SpaceCollection()
        Me.fi2spatisystemlistField = New SpatiSystemCollection()
        Me.fi2floorlistField = New FloorCollection()
        Me.fi2elementlistField = New ElementCollection()
        Me.fi2elementcomponentlistField = New ElementComponentCollection()
        Me.fi2userlistField = New UserCollection()
        Me.fi23dpropertyspacelistField = New ThreeDPropertySpaceCollection()
        Me.fi2propertyownerlistField = New PropertyOwnerCollection()
        Me.fi2valueunitlistField = New ValueUnitCollection()
        Me.fi2assessmentunitlistField = New AssessmentUnitCollection()
        Me.fi2facilityuselistField = New FacilityUseCollection()
        Me.fi2activitylistField = New ActivityCollection()
        Me.fi2activityspacelistField = New ActivitySpaceCollection()
        Me.fi2descrlistField = New DescrCollection()
        Me.fi2missiondescrlistField = New MissionDescrCollection()
    End Sub
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2leasecontract", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2leasecontractlist")>  _
    Public Property LeaseContracts() As LeaseContractCollection
        Get
            Return Me.fi2leasecontractlistField
        End Get
        Set
            Me.fi2leasecontractlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeLeaseContracts() As Boolean
        Return Me.fi2leasecontractlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2propertycontract", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2propertycontractlist")>  _
    Public Property PropertyContracts() As PropertyContractCollection
        Get
            Return Me.fi2propertycontractlistField
        End Get
        Set
            Me.fi2propertycontractlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializePropertyContracts() As Boolean
        Return Me.fi2propertycontractlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2salecontractlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2salecontract", IsNullable:=false)>  _
    Public Property SaleContracts() As SaleContractCollection
        Get
            Return Me.fi2salecontractlistField
        End Get
        Set
            Me.fi2salecontractlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeSaleContracts() As Boolean
        Return Me.fi2salecontractlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2purchcontract", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2purchcontractlist")>  _
    Public Property PurchaseContracts() As PurchContractCollection
        Get
            Return Me.fi2purchcontractlistField
        End Get
        Set
            Me.fi2purchcontractlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializePurchaseContracts() As Boolean
        Return Me.fi2purchcontractlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2employmentcontract", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2employmentcontractlist")>  _
    Public Property EmploymentContracts() As EmploymentContractCollection
        Get
            Return Me.fi2employmentcontractlistField
        End Get
        Set
            Me.fi2employmentcontractlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeEmploymentContracts() As Boolean
        Return Me.fi2employmentcontractlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2visionlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2vision", IsNullable:=false)>  _
    Public Property Visions() As VisionCollection
        Get
            Return Me.fi2visionlistField
        End Get
        Set
            Me.fi2visionlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeVisions() As Boolean
        Return Me.fi2visionlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2businessidea", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2businessidealist")>  _
    Public Property BusinessIdeas() As BusinessIdeaCollection
        Get
            Return Me.fi2businessidealistField
        End Get
        Set
            Me.fi2businessidealistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeBusinessIdeas() As Boolean
        Return Me.fi2businessidealistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2strategylist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2strategy", IsNullable:=false)>  _
    Public Property Strategies() As StrategyCollection
        Get
            Return Me.fi2strategylistField
        End Get
        Set
            Me.fi2strategylistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeStrategies() As Boolean
        Return Me.fi2strategylistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2outcomemeasurelist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2outcomemeasure", IsNullable:=false)>  _
    Public Property OutcomeMeasures() As OutcomeMeasureCollection
        Get
            Return Me.fi2outcomemeasurelistField
        End Get
        Set
            Me.fi2outcomemeasurelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeOutcomeMeasures() As Boolean
        Return Me.fi2outcomemeasurelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2goallist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2goal", IsNullable:=false)>  _
    Public Property Goals() As GoalCollection
        Get
            Return Me.fi2goallistField
        End Get
        Set
            Me.fi2goallistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeGoals() As Boolean
        Return Me.fi2goallistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityplan", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2activityplanlist")>  _
    Public Property ActivityPlans() As ActivityPlanCollection
        Get
            Return Me.fi2activityplanlistField
        End Get
        Set
            Me.fi2activityplanlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivityPlans() As Boolean
        Return Me.fi2activityplanlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2indicator", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2indicatorlist")>  _
    Public Property Indicators() As IndicatorCollection
        Get
            Return Me.fi2indicatorlistField
        End Get
        Set
            Me.fi2indicatorlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeIndicators() As Boolean
        Return Me.fi2indicatorlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2indicatortypelist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2indicatortype", IsNullable:=false)>  _
    Public Property IndicatorTypes() As IndicatorTypeCollection
        Get
            Return Me.fi2indicatortypelistField
        End Get
        Set
            Me.fi2indicatortypelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeIndicatorTypes() As Boolean
        Return Me.fi2indicatortypelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2indicatorclasslist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2indicatorclass", IsNullable:=false)>  _
    Public Property IndicatorClasses() As IndicatorClassCollection
        Get
            Return Me.fi2indicatorclasslistField
        End Get
        Set
            Me.fi2indicatorclasslistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeIndicatorClasses() As Boolean
        Return Me.fi2indicatorclasslistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2organization", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2organizationlist")>  _
    Public Property Organizations() As OrganizationCollection
        Get
            Return Me.fi2organizationlistField
        End Get
        Set
            Me.fi2organizationlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeOrganizations() As Boolean
        Return Me.fi2organizationlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2orgpartnerlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2orgpartner", IsNullable:=false)>  _
    Public Property OrgPartners() As OrgPartnerCollection
        Get
            Return Me.fi2orgpartnerlistField
        End Get
        Set
            Me.fi2orgpartnerlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeOrgPartners() As Boolean
        Return Me.fi2orgpartnerlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2task", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2tasklist")>  _
    Public Property Tasks() As TaskCollection
        Get
            Return Me.fi2tasklistField
        End Get
        Set
            Me.fi2tasklistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeTasks() As Boolean
        Return Me.fi2tasklistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2functionlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2function", IsNullable:=false)>  _
    Public Property Functions() As FunctionCollection
        Get
            Return Me.fi2functionlistField
        End Get
        Set
            Me.fi2functionlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeFunctions() As Boolean
        Return Me.fi2functionlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2qualification", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2qualificationlist")>  _
    Public Property Qualifications() As QualificationCollection
        Get
            Return Me.fi2qualificationlistField
        End Get
        Set
            Me.fi2qualificationlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeQualifications() As Boolean
        Return Me.fi2qualificationlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityevent", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2activityeventlist")>  _
    Public Property ActivityEvents() As ActivityEventCollection
        Get
            Return Me.fi2activityeventlistField
        End Get
        Set
            Me.fi2activityeventlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivityEvents() As Boolean
        Return Me.fi2activityeventlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2processinstance", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2processinstancelist")>  _
    Public Property ProcessInstances() As ProcessInstanceCollection
        Get
            Return Me.fi2processinstancelistField
        End Get
        Set
            Me.fi2processinstancelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeProcessInstances() As Boolean
        Return Me.fi2processinstancelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2processlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2process", IsNullable:=false)>  _
    Public Property Processes() As ProcessCollection
        Get
            Return Me.fi2processlistField
        End Get
        Set
            Me.fi2processlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeProcesses() As Boolean
        Return Me.fi2processlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2resuseratelist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2resuserate", IsNullable:=false)>  _
    Public Property ResUseRates() As ResUseRateCollection
        Get
            Return Me.fi2resuseratelistField
        End Get
        Set
            Me.fi2resuseratelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeResUseRates() As Boolean
        Return Me.fi2resuseratelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityarealist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2activityarea", IsNullable:=false)>  _
    Public Property ActivityAreas() As ActivityAreaCollection
        Get
            Return Me.fi2activityarealistField
        End Get
        Set
            Me.fi2activityarealistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivityAreas() As Boolean
        Return Me.fi2activityarealistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityperflist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2activityperf", IsNullable:=false)>  _
    Public Property ActivityPerformances() As ActivityPerfCollection
        Get
            Return Me.fi2activityperflistField
        End Get
        Set
            Me.fi2activityperflistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivityPerformances() As Boolean
        Return Me.fi2activityperflistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2method", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2methodlist")>  _
    Public Property Methods() As MethodCollection
        Get
            Return Me.fi2methodlistField
        End Get
        Set
            Me.fi2methodlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeMethods() As Boolean
        Return Me.fi2methodlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2resourcerecipe", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2resourcerecipelist")>  _
    Public Property ResourceRecipes() As ResourceRecipeCollection
        Get
            Return Me.fi2resourcerecipelistField
        End Get
        Set
            Me.fi2resourcerecipelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeResourceRecipes() As Boolean
        Return Me.fi2resourcerecipelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2constructcomplex", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2constructcomplexlist")>  _
    Public Property ConstructComplexes() As ConstructComplexCollection
        Get
            Return Me.fi2constructcomplexlistField
        End Get
        Set
            Me.fi2constructcomplexlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeConstructComplexes() As Boolean
        Return Me.fi2constructcomplexlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2propertylist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2property", IsNullable:=false)>  _
    Public Property Properties() As PropertyCollection
        Get
            Return Me.fi2propertylistField
        End Get
        Set
            Me.fi2propertylistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeProperties() As Boolean
        Return Me.fi2propertylistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2equipmentlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2equipment", IsNullable:=false)>  _
    Public Property Equipments() As EquipmentCollection
        Get
            Return Me.fi2equipmentlistField
        End Get
        Set
            Me.fi2equipmentlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeEquipments() As Boolean
        Return Me.fi2equipmentlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2cadestrialbuildinglist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2cadestrialbuilding", IsNullable:=false)>  _
    Public Property CadestrialBuildings() As CadestrialBuildingCollection
        Get
            Return Me.fi2cadestrialbuildinglistField
        End Get
        Set
            Me.fi2cadestrialbuildinglistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeCadestrialBuildings() As Boolean
        Return Me.fi2cadestrialbuildinglistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2structurelist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2structure", IsNullable:=false)>  _
    Public Property Structures() As StructureCollection
        Get
            Return Me.fi2structurelistField
        End Get
        Set
            Me.fi2structurelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeStructures() As Boolean
        Return Me.fi2structurelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2space", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2spacelist")>  _
    Public Property Spaces() As SpaceCollection
        Get
            Return Me.fi2spacelistField
        End Get
        Set
            Me.fi2spacelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeSpaces() As Boolean
        Return Me.fi2spacelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2spatisystem", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2spatisystemlist")>  _
    Public Property SpatialSystems() As SpatiSystemCollection
        Get
            Return Me.fi2spatisystemlistField
        End Get
        Set
            Me.fi2spatisystemlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeSpatialSystems() As Boolean
        Return Me.fi2spatisystemlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2floor", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2floorlist")>  _
    Public Property Floors() As FloorCollection
        Get
            Return Me.fi2floorlistField
        End Get
        Set
            Me.fi2floorlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeFloors() As Boolean
        Return Me.fi2floorlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2elementlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2element", IsNullable:=false)>  _
    Public Property Elements() As ElementCollection
        Get
            Return Me.fi2elementlistField
        End Get
        Set
            Me.fi2elementlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeElements() As Boolean
        Return Me.fi2elementlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2elementcomponentlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2elementcomponent", IsNullable:=false)>  _
    Public Property ElementComponents() As ElementComponentCollection
        Get
            Return Me.fi2elementcomponentlistField
        End Get
        Set
            Me.fi2elementcomponentlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeElementComponents() As Boolean
        Return Me.fi2elementcomponentlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2user", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2userlist")>  _
    Public Property Users() As UserCollection
        Get
            Return Me.fi2userlistField
        End Get
        Set
            Me.fi2userlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeUsers() As Boolean
        Return Me.fi2userlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi23dpropertyspace", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi23dpropertyspacelist")>  _
    Public Property ThreeDPropertySpaces() As ThreeDPropertySpaceCollection
        Get
            Return Me.fi23dpropertyspacelistField
        End Get
        Set
            Me.fi23dpropertyspacelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeThreeDPropertySpaces() As Boolean
        Return Me.fi23dpropertyspacelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyowner", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2propertyownerlist")>  _
    Public Property PropertyOwners() As PropertyOwnerCollection
        Get
            Return Me.fi2propertyownerlistField
        End Get
        Set
            Me.fi2propertyownerlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializePropertyOwners() As Boolean
        Return Me.fi2propertyownerlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2valueunitlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2valueunit", IsNullable:=false)>  _
    Public Property ValueUnits() As ValueUnitCollection
        Get
            Return Me.fi2valueunitlistField
        End Get
        Set
            Me.fi2valueunitlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeValueUnits() As Boolean
        Return Me.fi2valueunitlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2assessmentunitlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2assessmentunit", IsNullable:=false)>  _
    Public Property AssessmentUnits() As AssessmentUnitCollection
        Get
            Return Me.fi2assessmentunitlistField
        End Get
        Set
            Me.fi2assessmentunitlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeAssessmentUnits() As Boolean
        Return Me.fi2assessmentunitlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2facilityuselist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2facilityuse", IsNullable:=false)>  _
    Public Property FacilityUses() As FacilityUseCollection
        Get
            Return Me.fi2facilityuselistField
        End Get
        Set
            Me.fi2facilityuselistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeFacilityUses() As Boolean
        Return Me.fi2facilityuselistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2activitylist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2activity", IsNullable:=false)>  _
    Public Property Activities() As ActivityCollection
        Get
            Return Me.fi2activitylistField
        End Get
        Set
            Me.fi2activitylistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivities() As Boolean
        Return Me.fi2activitylistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityspace", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2activityspacelist")>  _
    Public Property ActivitySpaces() As ActivitySpaceCollection
        Get
            Return Me.fi2activityspacelistField
        End Get
        Set
            Me.fi2activityspacelistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeActivitySpaces() As Boolean
        Return Me.fi2activityspacelistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2descr", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute("fi2descrlist")>  _
    Public Property Descriptions() As DescrCollection
        Get
            Return Me.fi2descrlistField
        End Get
        Set
            Me.fi2descrlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeDescriptions() As Boolean
        Return Me.fi2descrlistField.Count > 0
    End Function
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute("fi2missiondescrlist"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2missiondescr", IsNullable:=false)>  _
    Public Property MissionDescriptions() As MissionDescrCollection
        Get
            Return Me.fi2missiondescrlistField
        End Get
        Set
            Me.fi2missiondescrlistField = Value
        End Set
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Function ShouldSerializeMissionDescriptions() As Boolean
        Return Me.fi2missiondescrlistField.Count > 0
    End Function
    
End Class
