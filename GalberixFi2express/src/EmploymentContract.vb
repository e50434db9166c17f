''' ******************************************************************************
''' ********** Class is NOT implemented yet in the Fi2Express format *************
''' ******************************************************************************
''' <summary>
''' EmploymentContract
''' &lt;xs:complexType name="fi2emplcontract"&gt; <remarks>NOT IMPLEMENTED YET in
''' the Fi2Express format</remarks>
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 Fi2Serializable("employmentcontract")> _
Public Class EmploymentContract
    Inherits StandardBase


    ''' <summary>
    ''' Only the actor collection is created in New; every other field is a string or a nullable
    ''' value that starts as Nothing.
    ''' </summary>
    Private fi2emplcontract_actorField As ActorCollection

    Private fi2emplcontract_dateField As Nullable(Of Date)

    Private fi2emplcontract_formField As String

    Private fi2emplcontract_placeField As String

    ''' <summary>
    ''' The field and XML element are spelled salery while the property and Fi2Element use salary,
    ''' so the two formats name this value differently; changing either string changes that format's
    ''' output.
    ''' </summary>
    Private fi2emplcontract_saleryField As Nullable(Of Double)

    Private fi2emplcontract_benefitField As String

    Private fi2emplcontract_agreementField As String

    Private fi2emplcontract_conditionField As String

    Private fi2emplcontract_paymentdateField As Nullable(Of Date)

    Private fi2emplcontract_revdateField As Nullable(Of Date)

    Private fi2emplcontract_vacationtermField As String

    ''' <summary>
    ''' A Nullable Double, so an absent value stays distinct from zero hours.
    ''' </summary>
    Private fi2emplcontract_workhourtermField As Nullable(Of Double)

    ''' <summary>
    ''' No explicit MyBase.New() appears; Visual Basic calls the parameterless base constructor
    ''' implicitly before Actors is created.
    ''' </summary>
    Public Sub New()

        Me.fi2emplcontract_actorField = New ActorCollection

    End Sub

    ''' <summary>
    ''' Each actor is written as its own fi2emplcontract_actor element with no wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "actor", 100)> _
    Public Property Actors() As ActorCollection
        Get
            Return Me.fi2emplcontract_actorField
        End Get
        Set(ByVal value As ActorCollection)
            Me.fi2emplcontract_actorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("date")> _
    Public Property ContractDate() As Nullable(Of Date)
        Get
            ' DataType date writes only the date part of ContractDate, dropping any time of day.
            Return Me.fi2emplcontract_dateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2emplcontract_dateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_form", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("form")> _
    Public Property Form() As String
        Get
            Return Me.fi2emplcontract_formField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_formField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_place", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("place")> _
    Public Property Place() As String
        Get
            Return Me.fi2emplcontract_placeField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_placeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_salery", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("salary")> _
    Public Property Salary() As Nullable(Of Double)
        Get
            ' Nothing limits the range or sign of the salary; a missing value is Nothing rather
            ' than zero.
            Return Me.fi2emplcontract_saleryField
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me.fi2emplcontract_saleryField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_benefit", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("benefit")> _
    Public Property Benefit() As String
        Get
            Return Me.fi2emplcontract_benefitField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_benefitField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_agreement", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("agreement")> _
    Public Property Agreement() As String
        Get
            Return Me.fi2emplcontract_agreementField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_agreementField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_condition", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("condition")> _
    Public Property Condition() As String
        Get
            Return Me.fi2emplcontract_conditionField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_conditionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_paymentdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("paymentdate")> _
    Public Property PaymentDate() As Nullable(Of Date)
        Get
            ' Unlike ContractDate and RevDate, this has no DataType date, so XmlSerializer writes
            ' it as a full date and time value rather than a date alone.
            Return Me.fi2emplcontract_paymentdateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2emplcontract_paymentdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_revdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("revdate")> _
    Public Property RevDate() As Nullable(Of Date)
        Get
            ' Written date-only, like ContractDate; nothing checks how it relates to ContractDate
            ' or PaymentDate.
            Return Me.fi2emplcontract_revdateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2emplcontract_revdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_vacationterm", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("vacationterm")> _
    Public Property VacationTerm() As String
        Get
            ' Free text; no format or unit is enforced.
            Return Me.fi2emplcontract_vacationtermField
        End Get
        Set(ByVal value As String)
            Me.fi2emplcontract_vacationtermField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_workhourterm", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("workhourterm")> _
    Public Property WorkhourTerm() As Nullable(Of Double)
        Get
            ' Stored as given with no range check, so a fractional value such as 37.5 or a
            ' negative number is accepted unchanged.
            Return Me.fi2emplcontract_workhourtermField
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me.fi2emplcontract_workhourtermField = value
        End Set
    End Property

End Class

''' ******************************************************************************
''' ********** Class is NOT implemented yet in the Fi2Express format *************
''' ******************************************************************************
''' <summary>
''' Collection of EmploymentContract for associating with a format element
''' </summary>
''' <remarks>NOT IMPLEMENTED YET in the Fi2Express format</remarks>
Public Class EmploymentContractCollection
    Inherits Fi2ObjectCollection(Of EmploymentContract)
   

End Class
