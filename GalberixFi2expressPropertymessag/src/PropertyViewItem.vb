' Reads and writes the XML for property message items: apparea items that carry raw XML data, view
' items nested to any depth, and the identification block each view item carries. Each ReadXml
' expects the reader on a fixed node and leaves it on a fixed node, and the next reader depends on
' that; for instance ItemIdentification.ReadXml consumes its whole element, so ViewItem can go
' straight on to its children through Extra. Each WriteXml writes only attributes and content, and
' the caller opens and closes the surrounding element. UntypedViewItem stores its type name in an
' attribute so that a generic wrapper can be resolved when reading.
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.ComponentModel

<System.SerializableAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2SerializableAttribute("apparea")> _
Public Class AppareaItem
    Inherits ObjectBase

#Region "Fields"

    ''' <summary>
    ''' Typed Object, yet ReadXml stores the inner markup as a String, and WriteXml passes the value
    ''' through CStr and parses it again, so any value put here must become text that parses as
    ''' element content.
    ''' </summary>
    Private fi2apparea_dataField As Object

    Private idField As String

    Private usageField As String

    Private ownerField As String

    Private originField As String

#End Region

#Region "Properties"

    '''<remarks/>
    <Fi2ElementAttribute("data"), _
    System.Xml.Serialization.XmlElementAttribute("fi2apparea_data")> _
    Public Property Data() As Object
        Get
            Return Me.fi2apparea_dataField
        End Get
        Set(ByVal value As Object)
            Me.fi2apparea_dataField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute("id"), _
    Fi2AttributeAttribute("id")> _
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    <Fi2AttributeAttribute("usage"), _
    System.Xml.Serialization.XmlAttributeAttribute("usage")> _
    Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute("owner"), _
    Fi2AttributeAttribute("owner")> _
    Public Property Owner() As String
        Get
            Return Me.ownerField
        End Get
        Set(ByVal value As String)
            Me.ownerField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute("origin"), _
    Fi2AttributeAttribute("origin")> _
    Public Property Origin() As String
        Get
            Return Me.originField
        End Get
        Set(ByVal value As String)
            Me.originField = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Expects the reader on the apparea start tag, and a missing attribute gives Nothing. When the
    ''' element is non-empty but has no fi2apparea_data child, Data keeps whatever value it had
    ''' before.
    ''' </summary>
    Public Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)
        Me.idField = reader("id")
        Me.usageField = reader("usage")
        Me.ownerField = reader("owner")
        Me.originField = reader("origin")
        If Not reader.IsEmptyElement Then
            reader.Read()
            ' ReadInnerXml returns the content as markup, without the fi2apparea_data tags, and
            ' moves past that element's end tag.
            If reader.MoveToContent = Xml.XmlNodeType.Element AndAlso reader.LocalName = "fi2apparea_data" Then
                Me.fi2apparea_dataField = reader.ReadInnerXml
            End If
            ' Skips whitespace so that the final Read consumes the apparea end tag when
            ' fi2apparea_data was the only child.
            reader.MoveToContent()
        End If
        ' Moves past the end tag, or past the element itself when it is empty.
        reader.Read()
    End Sub

    ''' <summary>
    ''' Attributes must be written before any child element, so the four optional attributes come
    ''' first.
    ''' </summary>
    Public Overrides Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
        With writer
            Extra.WriteOptionalAttribute(writer, "id", Me.idField)
            Extra.WriteOptionalAttribute(writer, "usage", Me.usageField)
            Extra.WriteOptionalAttribute(writer, "owner", Me.ownerField)
            Extra.WriteOptionalAttribute(writer, "origin", Me.originField)
            If Me.fi2apparea_dataField IsNot Nothing Then
                writer.WriteStartElement("fi2apparea_data")
                ' The stored text is parsed again as element content (text, any number of
                ' elements) and copied node by node, so it is written as markup, not as escaped text.
                Dim dataReader As New System.Xml.XmlTextReader(CStr(Me.fi2apparea_dataField), System.Xml.XmlNodeType.Element, Nothing)
                ' With DTD processing prohibited, a DTD in the stored text makes the reader throw
                ' instead of being processed.
                dataReader.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                ' Passing False copies attributes as they appear, without adding defaults.
                writer.WriteNode(dataReader, False)
                writer.WriteEndElement()
            End If
        End With
    End Sub

#End Region

End Class

Partial Public Class AppareaItemCollection
    Inherits Fi2ObjectCollection(Of Galberix.Fi2express.Propertymessage.AppareaItem)
End Class

Partial Public Class ViewItem
    Inherits ViewBase
    Implements IXmlSerializable

#Region "Fields"

    ''' <summary>
    ''' Set only by the constructor. Items read from a fi2propertyviewitem wrapper have no type, so
    ''' ReadXml skips nested items for them; WriteXml needs a type, because it builds the
    ''' identification tag name from it.
    ''' </summary>
    Protected mItemType As Type
    ''' <summary>
    ''' Replaced by a new instance on every ReadXml, so a reference kept from before a read no
    ''' longer reflects the item.
    ''' </summary>
    Private mIdentification As New ItemIdentification

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of ViewItem
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Used by ReadViewItemCollection and ViewItemCollection.Add with the type resolved from a
    ''' name.
    ''' </summary>
    Public Sub New(ByVal itemType As Type)
        mItemType = itemType
    End Sub

#End Region

#Region "Properties"

    Public Property Identification() As ItemIdentification
        Get
            Return mIdentification
        End Get
        Set(ByVal value As ItemIdentification)
            mIdentification = value
        End Set
    End Property

    Public ReadOnly Property ItemType() As Type
        Get
            Return mItemType
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' do not use
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)> _
     Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Throw New NotImplementedException
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overridable Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml

        ' The caller has set IdAttribute from the wrapper element.
        ' A fresh identification on each read, so nothing from an earlier read remains.
        mIdentification = New ItemIdentification
        ' Reads the element the reader is on. For typed items that is the fi2<type>id child after
        ' the wrapper start tag, and for property view items it is the wrapper itself; afterwards
        ' the reader is past that element's end tag.
        mIdentification.ReadXml(reader)

        If mItemType IsNot Nothing Then
            ' Children follow as sibling fi2*item elements, and the loop stops at the wrapper end
            ' tag, which ReadViewItemCollection then consumes.
            Extra.ReadViewItemCollection(reader, Me.ViewItems)
        End If

    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overridable Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml

        Extra.WriteOptionalAttribute(writer, "id", Me.IdAttribute)

        ' Type Building gives fi2buildingid. Reading does not check this name, because
        ' ItemIdentification takes whatever element comes next.
        Dim tagName = "fi2" & mItemType.Name.ToLower & "id"
        writer.WriteStartElement(tagName)
        mIdentification.WriteXml(writer)
        writer.WriteEndElement()
        ' Children come after the identification, which is the order in which ReadXml expects
        ' them.
        Extra.WriteViewItemCollection(writer, ViewItems)

    End Sub

#End Region

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class ViewId
    Implements System.Xml.Serialization.IXmlSerializable

    Private fi2viewnameField As String

    Private usageField As String

    Private valueField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Viewname() As String
        Get
            Return Me.fi2viewnameField
        End Get
        Set(ByVal value As String)
            Me.fi2viewnameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Expects the reader on the fi2viewid start tag, and the view name is kept in the fi2viewname
    ''' attribute.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        Me.fi2viewnameField = reader("fi2viewname")
        Me.usageField = reader("usage")
        ' Reads the text and moves past the fi2viewid end tag.
        Me.valueField = reader.ReadElementContentAsString
    End Sub

    ''' <summary>
    ''' Both attributes are written directly rather than through WriteOptionalAttribute, followed by
    ''' the value as the element's text.
    ''' </summary>
    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        With writer
            .WriteAttributeString("fi2viewname", Me.fi2viewnameField)
            .WriteAttributeString("usage", Me.usageField)
            .WriteValue(Me.valueField)
        End With
    End Sub
End Class

Public Class ViewIdCollection
    Inherits System.Collections.ObjectModel.Collection(Of ViewId)
End Class

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class ItemAppareaItem
    Implements System.Xml.Serialization.IXmlSerializable

#Region "Fields"

    ''' <summary>
    ''' Typed Object, but ReadXml stores a String and WriteXml calls ToString, so it must be set
    ''' before writing.
    ''' </summary>
    Private fi2apparea_idField As Object

    Private usageField As String

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    Public Sub New(ByVal usage As String, ByVal id As String)
        Me.usageField = usage
        Me.fi2apparea_idField = id
    End Sub
#End Region

#Region "Properties"

    Public Property Id() As Object
        Get
            Return Me.fi2apparea_idField
        End Get
        Set(ByVal value As Object)
            Me.fi2apparea_idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
     Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Expects the reader on the fi2itemappareaitem start tag: usage is read there, Read steps
    ''' to the child, and ReadElementString consumes it. Stops on its own end tag, with or
    ''' without whitespace before it.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        Me.usageField = reader("usage")
        reader.Read()
        Me.fi2apparea_idField = reader.ReadElementString("fi2apparea_id")
        reader.MoveToContent()
    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        writer.WriteAttributeString("usage", Me.usageField)
        ' The id goes into a child element after the usage attribute, matching the order ReadXml
        ' reads.
        writer.WriteElementString("fi2apparea_id", Me.fi2apparea_idField.ToString)
    End Sub

#End Region

End Class

Partial Public Class ItemAppareaItemCollection
    Inherits System.Collections.ObjectModel.Collection(Of ItemAppareaItem)
End Class

<System.SerializableAttribute()> _
Partial Public Class ItemIdentification
    Implements System.Xml.Serialization.IXmlSerializable

#Region "Fields"

    Private fi2itemNameField As String

    ''' <summary>
    ''' Stays Nothing unless a fi2itemclass element was read or the property was set, and WriteXml
    ''' omits the element when it is Nothing.
    ''' </summary>
    Private fi2itemclassField As [Class]

    Private fi2itemidField As String

    ''' <summary>
    ''' ReadXml appends to this collection and to the view id collection without clearing them;
    ''' ViewItem avoids repeats by reading into a new ItemIdentification.
    ''' </summary>
    Private fi2itemappareaitemField As New ItemAppareaItemCollection

    Private fi2viewidField As New ViewIdCollection

    Private idField As String

    Private usageField As String

#End Region

#Region "Properties"

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fi2itemname")> _
    Public Property Name() As String
        Get
            Return Me.fi2itemNameField
        End Get
        Set(ByVal value As String)
            Me.fi2itemNameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fi2itemclass")> _
    Public Property [Class]() As [Class]
        Get
            Return Me.fi2itemclassField
        End Get
        Set(ByVal value As [Class])
            Me.fi2itemclassField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fi2itemid")> _
    Public Property ItemId() As String
        Get
            Return Me.fi2itemidField
        End Get
        Set(ByVal value As String)
            Me.fi2itemidField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fi2itemappareaitem")> _
    Public Property AppareaItems() As ItemAppareaItemCollection
        Get
            Return Me.fi2itemappareaitemField
        End Get
        Set(ByVal value As ItemAppareaItemCollection)
            Me.fi2itemappareaitemField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fi2viewid")> _
    Public Property ViewIds() As ViewIdCollection
        Get
            Return Me.fi2viewidField
        End Get
        Set(ByVal value As ViewIdCollection)
            Me.fi2viewidField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute("id")> _
    Public Property IdAttribute() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute("usage")> _
    Public Property UsageAttribute() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' function not implemented
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Expected order inside the element: optional fi2itemname, optional fi2itemclass, required
    ''' fi2itemid, any number of fi2itemappareaitem, any number of fi2viewid, then the end tag. The
    ''' reader ends past that end tag.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        With reader
            ' Skips whitespace before the identification's start tag.
            .MoveToContent()
            ' Attributes are taken while the reader is still on the start tag, and Read then moves
            ' to the first child.
            Me.idField = reader("id")
            Me.usageField = reader("usage")
            .Read()
            'in reading this section one optional item can occur
            'namely the item name of the identification
            If .MoveToContent = Xml.XmlNodeType.Element And .LocalName.ToLower = "fi2itemname" Then
                ' The name is matched in lower case above, but ReadElementString then requires the
                ' exact name fi2itemname and throws otherwise.
                Me.fi2itemNameField = .ReadElementString("fi2itemname")
            End If
            'the next optional element to read is the fi2itemclass
            If .MoveToContent = Xml.XmlNodeType.Element And .LocalName = "fi2itemclass" Then
                fi2itemclassField = New [Class]
                fi2itemclassField.ReadXml(reader)
            End If
            ' Required: ReadElementString throws an XmlException unless the current element is
            ' fi2itemid, and it leaves the reader past that element's end tag.
            Me.fi2itemidField = .ReadElementString("fi2itemid")
            'skip two element the start- and end tag of appareaitem
            While .MoveToContent = Xml.XmlNodeType.Element And .LocalName = "fi2itemappareaitem"
                Dim appitem As New ItemAppareaItem
                appitem.ReadXml(reader)
                fi2itemappareaitemField.Add(appitem)
                ' ItemAppareaItem.ReadXml stops on its own end tag. That tag is consumed here so
                ' MoveToContent sees the next sibling.
                If reader.NodeType = Xml.XmlNodeType.EndElement Then
                    .Read()
                End If
            End While

            'skip two element the start- and end tag of viewid
            While .MoveToContent = Xml.XmlNodeType.Element And .LocalName = "fi2viewid"
                Dim viewid As New ViewId
                ' ViewId.ReadXml consumes the whole element, end tag included, so no extra Read is
                ' needed here.
                viewid.ReadXml(reader)
                fi2viewidField.Add(viewid)
            End While
            ' Consumes the identification's end tag, which requires that no other element follows
            ' the view ids.
            .Read()
        End With

    End Sub

    ''' <summary>
    ''' Writes the children in the order ReadXml requires, and fi2itemid is always written because
    ''' reading needs it.
    ''' </summary>
    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        With writer
            Extra.WriteOptionalAttribute(writer, "id", Me.idField)
            Extra.WriteOptionalAttribute(writer, "usage", Me.usageField)
            If Me.fi2itemNameField IsNot Nothing Then .WriteElementString("fi2itemname", Me.fi2itemNameField)
            If Me.fi2itemclassField IsNot Nothing Then
                .WriteStartElement("fi2itemclass")
                Me.fi2itemclassField.WriteXml(writer)
                .WriteEndElement()
            End If
            .WriteElementString("fi2itemid", Me.fi2itemidField)

            ' Each item gets its fi2itemappareaitem wrapper here, because ItemAppareaItem.WriteXml
            ' writes only its attribute and child.
            For Each item As ItemAppareaItem In fi2itemappareaitemField
                .WriteStartElement("fi2itemappareaitem")
                item.WriteXml(writer)
                .WriteEndElement()
            Next

            For Each viewid As ViewId In fi2viewidField
                .WriteStartElement("fi2viewid")
                viewid.WriteXml(writer)
                .WriteEndElement()
            Next
        End With

    End Sub
#End Region

End Class

Partial Public Class ItemIdentificationCollection
    Inherits System.Collections.ObjectModel.Collection(Of ItemIdentification)
End Class

Partial Public Class UntypedViewItem
    Inherits ViewItem

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of UntypedViewItem
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    Public Sub New(ByVal itemType As Type)
        MyBase.New(itemType)
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Unlike ViewItem.ReadXml, this always reads nested items.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)

        ' The reader is already past the fi2untypeditem start tag and is on the identification
        ' element.
        Me.Identification = New ItemIdentification
        Me.Identification.ReadXml(reader)

        ' ReadViewItemCollection creates the children, and their wrapper names decide whether each
        ' child is typed or untyped.
        Extra.ReadViewItemCollection(reader, Me.ViewItems, True)

    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
        ' The wrapper name is always fi2untypeditem, so the type travels in this attribute.
        ' Reading looks it up as Galberix.Fi2Express.<name> in GalberixFi2ExpressBase, so only
        ' types there survive a round trip.
        writer.WriteAttributeString("itemtype", Me.ItemType.Name)
        Extra.WriteOptionalAttribute(writer, "id", Me.IdAttribute)

        ' A fixed tag, where ViewItem builds one from the type; reading ignores the name in both
        ' cases.
        writer.WriteStartElement("fi2untypeditemid")
        Me.Identification.WriteXml(writer)
        writer.WriteEndElement()

        Extra.WriteViewItemCollection(writer, Me.ViewItems)

    End Sub

#End Region

End Class
