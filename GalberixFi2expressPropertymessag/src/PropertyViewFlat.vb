Imports System.Xml.Serialization

<Serializable()> _
Partial Public Class PropertyViewFlat
    Inherits View


    Private mGuid As String
    Private mId As String
    ''' <summary>
    ''' Usage here shadows View.Usage. ReadXml and WriteXml below use these fields, not the base ones.
    ''' </summary>
    Private mUsage As String
    ''' <summary>
    ''' Created with the instance, so ReadXml can append and WriteXml can loop without a Nothing
    ''' check. ReadXml adds to any items already present without clearing them.
    ''' </summary>
    Private mPropertyViewItems As New ItemIdentificationCollection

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

    Public Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)
        mGuid = reader("guid")
        ' Stored in mId, not in the base IdAttribute that View.ReadXml fills. A missing attribute
        ' gives Nothing, which WriteXml then leaves out.
        mId = reader("id")
        mUsage = reader("usage")
        ' Captured before Read, because afterwards the reader is on the next node.
        Dim isEmpty = reader.IsEmptyElement
        reader.Read()
        If isEmpty Then Return
        ' ItemIdentification.ReadXml consumes its whole element, so each pass moves on. The loop
        ' stops at the first other node.
        While reader.MoveToContent = Xml.XmlNodeType.Element AndAlso reader.LocalName = "fi2propertyviewitem"
            Dim item As New ItemIdentification
            item.ReadXml(reader)
            mPropertyViewItems.Add(item)
        End While
        ' Consumes the end tag of this view.
        reader.Read()
    End Sub

    Public Overrides Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
        Extra.WriteOptionalAttribute(writer, "guid", mGuid)
        Extra.WriteOptionalAttribute(writer, "id", mId)
        Extra.WriteOptionalAttribute(writer, "usage", mUsage)
        ' Each identification gets its own wrapper element and writes only its attributes and
        ' children into it.
        For Each item In mPropertyViewItems
            writer.WriteStartElement("fi2propertyviewitem")
            item.WriteXml(writer)
            writer.WriteEndElement()
        Next
    End Sub

End Class
