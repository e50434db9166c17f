''' <summary>
''' Contract
''' &lt;xs:complexType name="fi2contr"&gt; 
''' </summary>
''' <remarks></remarks>
<Fi2Serializable("contr")> _
Public Class Contract
    Inherits ObjectBase
  


    ''' <summary>
    ''' Both dates are Nullable so an unknown date stays distinct from a real one; nothing checks
    ''' how SignDate and ContractDate relate to each other.
    ''' </summary>
    Private fi2contr_signdateField As Nullable(Of Date)

    Private fi2contr_dateField As Nullable(Of Date)

    Private fi2contr_partnerField As PartnerCollection

    ''' <summary>
    ''' No explicit MyBase.New() appears, but Visual Basic calls the parameterless base constructor
    ''' implicitly before this body.
    ''' </summary>
    Public Sub New()

        ' Only Partners is created, so partners can be added at once; both dates start as Nothing.
        Me.fi2contr_partnerField = New PartnerCollection

    End Sub


    ''' <summary>
    ''' Signdate
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_signdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("signdate", 100)> _
    Public Property SignDate() As Nullable(Of Date)
        Get
            ' DataType date makes XmlSerializer write only the date part, so any time of day held
            ' here does not appear in the output.
            Return Me.fi2contr_signdateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2contr_signdateField = value
        End Set
    End Property


    ''' <summary>
    ''' Contract date
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
     Fi2Element("date")> _
     Public Property ContractDate() As Nullable(Of Date)
        Get
            Return Me.fi2contr_dateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2contr_dateField = value
        End Set
    End Property


    ''' <summary>
    ''' Contract partners
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_partner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Collection("", "partner")> _
    Public Property Partners() As PartnerCollection
        Get
            ' Written as repeated fi2contr_partner elements with no wrapper, matching the empty
            ' first Fi2Collection argument.
            Return Me.fi2contr_partnerField
        End Get
        Set(ByVal value As PartnerCollection)
            Me.fi2contr_partnerField = value
        End Set
    End Property

End Class
''' <summary>
''' Contract collection for associating a collection of contract on a format element
''' </summary>
''' <remarks></remarks>
Public Class ContractCollection
    Inherits Fi2ObjectCollection(Of Contract)


End Class
