Imports System.Xml.Serialization

''' <summary>
'''  Cadastrial building
''' </summary>
''' <remarks>This is basicly a building as is according
''' the national geographical registry.
''' Inherits from StandardBase
''' </remarks>
<Fi2Serializable("cadestrialbuild")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<System.SerializableAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class CadestrialBuilding
    Inherits StandardBase

    ''' <summary>
    ''' Addresses
    ''' </summary>
    ''' <remarks>The addresses where the building can be located</remarks>
    Private fi2cadestrialbuild_addressField As AddressCollection
    ''' <summary>
    ''' Number
    ''' </summary>
    ''' <remarks></remarks>
    Private fi2cadestrialbuild_numberField As String
    ''' <summary>
    ''' Use
    ''' </summary>
    ''' <remarks></remarks>
    Private fi2cadestrialbuild_useField As String
    ''' <summary>
    ''' XCoord
    ''' </summary>
    ''' <remarks>If only the center coord of the cadestrial building is known</remarks>
    Private fi2cadestrialbuild_xcoordField As String
    ''' <summary>
    ''' YCoord
    ''' </summary>
    ''' <remarks>If only the center coord of the cadestrial building is known</remarks>
    Private fi2cadestrialbuild_ycoordField As String
    ''' <summary>
    ''' ConstrYear
    ''' </summary>
    ''' <remarks></remarks>
    Private fi2cadestrialbuild_constryearField As String
    ''' <summary>
    ''' ReconstrYear
    ''' </summary>
    ''' <remarks>Note: Not a date</remarks>
    Private fi2cadestrialbuild_reconstryearField As String
    ''' <summary>
    ''' ValueYear
    ''' </summary>
    ''' <remarks>Note: Not a date</remarks>
    Private fi2cadestrialbuild_valueyearField As String
    ''' <summary>
    ''' Areas
    ''' </summary>
    ''' <remarks>Building areas, areas with typicaly
    ''' different uses</remarks>
    Private fi2cadestrialbuild_areaField As AreaCollection

    ''' <summary>
    ''' New
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Addresses and Areas start empty so callers can add to them at once.
        MyBase.New()
        Me.fi2cadestrialbuild_addressField = New AddressCollection
        Me.fi2cadestrialbuild_areaField = New AreaCollection
    End Sub

    ''' <summary>
    ''' The address where the cadestrial is located
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This is a collection so that more than 
    ''' one adress, for example if a place was renumbered,
    ''' might be present on the fi2_address</remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100), _
     Fi2Collection("", "address", 100)> _
    Public Property Addresses() As AddressCollection
        Get
            ' Every serialized member of this class has an XmlSerializer Order, 100 for
            ' Addresses and 110 to 180 for the rest. Once one member uses Order, XmlSerializer
            ' requires it on all of them, so a new property must get its own value too. The
            ' gaps of 10 leave room to insert a member between two others without renumbering.
            Return Me.fi2cadestrialbuild_addressField
        End Get
        Set(ByVal value As AddressCollection)
            ' Setting Nothing replaces the empty collection the constructor made.
            Me.fi2cadestrialbuild_addressField = value
        End Set
    End Property

    ''' <summary>
    ''' NUMBER
    ''' The cadastral number for the Building as a a token
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_number", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110), _
    Fi2Element("number")> _
    Public Property Number() As String
        Get
            ' Number is kept as text, so values with leading zeros or letters are written back
            ' exactly as they were read.
            Return Me.fi2cadestrialbuild_numberField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_numberField = value
        End Set
    End Property

    ''' <summary>
    ''' The cadastrial buildings official or human contemporary main use
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_use", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120), _
    Fi2Element("use")> _
    Public Property Use() As String
        Get
            Return Me.fi2cadestrialbuild_useField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_useField = value
        End Set
    End Property

    ''' <summary>
    ''' The reference x coordinate for the Building. Used if the buildings outline is unknown
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>cfXCoord in area is more often used...</remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_xcoord", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130), _
     Fi2Element("xcoord")> _
     Public Property XCoord() As String
        Get
            ' Coordinates are kept as text. No parsing, range check or unit is applied here,
            ' so the value goes out in whatever form the source gave it.
            Return Me.fi2cadestrialbuild_xcoordField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_xcoordField = value
        End Set
    End Property


    ''' <summary>
    ''' The reference y coordinate for the Building. Used if the buildings outline is unknown
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Might seem counterintuitive that the more exact "fast egendom" have the less usable
    ''' fi2skam_ycoord and x-coord while fi2_area has fi2area_heigth collections but you
    ''' just have to live with it...the skam ones are used less often </remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_ycoord", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140), _
     Fi2Element("ycoord")> _
     Public Property YCoord() As String
        Get
            Return Me.fi2cadestrialbuild_ycoordField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_ycoordField = value
        End Set
    End Property

    ''' <summary>
    ''' The year the building was constructed. Note: Not a date...
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_constryear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150), _
     Fi2Element("constryear")> _
     Public Property ConstrYear() As String
        Get
            ' The year fields are Strings, not Date. A value such as 1975 is written as given,
            ' with no day or month attached.
            Return Me.fi2cadestrialbuild_constryearField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_constryearField = value
        End Set
    End Property


    ''' <summary>
    ''' The year the building was reconstructed. Note: Not a date...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_reconstryear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160), _
     Fi2Element("reconstryear")> _
     Public Property ReconstrYear() As String
        Get
            ' Like ConstrYear, this is plain text with no check that it is a year or that it
            ' comes after ConstrYear.
            Return Me.fi2cadestrialbuild_reconstryearField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_reconstryearField = value
        End Set
    End Property

    ''' <summary>
    ''' The year the value measurements of the building was made.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks> Note order 170 means that its defined before further...</remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_valueyear", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170), _
     Fi2Element("valueyear")> _
     Public Property ValueYear() As String
        Get
            Return Me.fi2cadestrialbuild_valueyearField
        End Get
        Set(ByVal value As String)
            Me.fi2cadestrialbuild_valueyearField = value
        End Set
    End Property

    ''' <summary>
    ''' Areas
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Building areas where the technical and in first phase also
    ''' geographical content for a specific area is defined</remarks>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=180), _
     Fi2Collection("", "area")> _
    Public Property Areas() As AreaCollection
        Get
            ' Areas has Order 180, the highest in this class, so XmlSerializer writes it as
            ' the last element of the sequence.
            Return Me.fi2cadestrialbuild_areaField
        End Get
        Set(ByVal value As AreaCollection)
            Me.fi2cadestrialbuild_areaField = value
        End Set
    End Property

End Class
''' <summary>
''' Collection of cadestrial buildings associated with a cadestrial reg element
''' </summary>
''' <remarks></remarks>
Public Class CadestrialBuildingCollection
    Inherits Fi2ObjectCollection(Of CadestrialBuilding)
   

End Class
