Imports System.Xml.Serialization

<Serializable()> _
Partial Public Class PropertyViewFlat
    Inherits View


    Private mGuid As String
    Private mId As String
    ''' <summary>
    ''' Usage here shadows View.Usage. View.ReadXml and View.WriteXml use the base field, not
    ''' this one.
    ''' </summary>
    Private mUsage As String
    Private mPropertyViewItems As ItemIdentificationCollection

    <XmlAttribute("guid")> _
    Public Property Guid() As String
        Get
            Return mGuid
        End Get
        Set(ByVal NewValue As String)
            mGuid = NewValue
        End Set
    End Property

    <XmlAttribute("id")> _
  Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property


    <XmlAttribute("usage")> _
    Public Property Usage() As String
        Get
            Return mUsage
        End Get
        Set(ByVal NewValue As String)
            mUsage = NewValue
        End Set

    End Property

    <XmlElement("fi2propertyviewitem")> _
    Public Property PropertyViewItems() As Object
        Get
            Return mPropertyViewItems
        End Get
        Set(ByVal NewValue As Object)
            ' CType throws InvalidCastException unless the value is an
            ' ItemIdentificationCollection or Nothing.
            mPropertyViewItems = CType(NewValue, ItemIdentificationCollection)
        End Set
    End Property

End Class
