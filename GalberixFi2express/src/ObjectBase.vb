''' <summary>
''' Base of the Fi2 objects. ReadXml and WriteXml map an object by reflection over its Fi2
''' attributes. ReadXml starts on the element's start tag and consumes the element; WriteXml
''' writes the attributes and children only, the caller writes the element itself.
''' </summary>
Public MustInherit Class ObjectBase
    Implements System.Xml.Serialization.IXmlSerializable

    ''' <summary>
    ''' Set by a ReadXml that keeps its raw element to parse later (Polygon).
    ''' </summary>
    Protected fi2docElement As System.Xml.XmlElement

    ''' <summary>
    ''' While True, Polygon.ReadXml keeps its raw element and parses it on first access.
    ''' </summary>
    Public Shared Property DelayedDeserialization As Boolean = True

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function

    ''' <summary>
    ''' Overridable so a derived type can read its element another way; the default fills properties
    ''' from the Fi2 attributes and consumes the whole element.
    ''' </summary>
    Public Overridable Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        ReadMembers(reader, Me)
    End Sub

    Public Overridable Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        WriteMembers(writer, Me)
    End Sub

#Region "Reflection over the Fi2 attributes"

    ''' <summary>
    ''' Builds the name prefix from the Fi2Serializable attribute, which is also found on a base
    ''' class when the type has none: "class" gives fi2class, "fi2space" stays as it is, and no
    ''' attribute or an empty name gives an empty prefix.
    ''' </summary>
    Private Shared Function ElementPrefix(ByVal t As Type) As String
        Dim attr = CType(Attribute.GetCustomAttribute(t, GetType(Fi2SerializableAttribute)), Fi2SerializableAttribute)
        If attr Is Nothing OrElse attr.Name.Length = 0 Then Return ""
        Return If(attr.Name.StartsWith("fi2"), attr.Name, "fi2" & attr.Name)
    End Function

    ''' <summary>
    ''' Joins a member name to the prefix: with prefix fi2space, "ids" gives fi2space_ids, "fi2_id"
    ''' stays fi2_id, and an empty name gives fi2space itself.
    ''' </summary>
    Private Shared Function Fi2Name(ByVal prefix As String, ByVal name As String) As String
        If name.Length = 0 Then Return prefix
        If name.StartsWith("fi2") Then Return name
        Return prefix & "_" & name
    End Function

    ''' <summary>
    ''' Asking for the abstract Fi2ContentAttribute matches any of its subclasses, so one lookup
    ''' finds an element, collection or text member.
    ''' </summary>
    Private Shared Function ContentAttribute(ByVal p As System.Reflection.PropertyInfo) As Fi2ContentAttribute
        Return CType(Attribute.GetCustomAttribute(p, GetType(Fi2ContentAttribute)), Fi2ContentAttribute)
    End Function

    Private Shared Function AttributeOf(ByVal p As System.Reflection.PropertyInfo) As Fi2AttributeAttribute
        Return CType(Attribute.GetCustomAttribute(p, GetType(Fi2AttributeAttribute)), Fi2AttributeAttribute)
    End Function

    ''' <summary>
    ''' The content properties in writing order, by order number; a member without one takes the
    ''' order of the member declared before it, base classes counted first.
    ''' </summary>
    Private Shared Function ContentProperties(ByVal t As Type) As List(Of System.Reflection.PropertyInfo)
        ' Walks from the object's type up to Object and inserts each type at the front, so the
        ' list runs base first and base members get the earlier places.
        Dim chain As New List(Of Type)
        Do While t IsNot Nothing
            chain.Insert(0, t)
            t = t.BaseType
        Loop
        Dim props As New List(Of System.Reflection.PropertyInfo)
        Dim orders As New List(Of Integer)
        Dim order As Integer = 0
        For Each ct In chain
            For Each p In ct.GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.DeclaredOnly)
                Dim attr = ContentAttribute(p)
                ' A name already taken by a base class is skipped, so a redeclared property keeps
                ' the base's position.
                If attr Is Nothing OrElse props.Exists(Function(x) x.Name = p.Name) Then Continue For
                ' An order of 0 means none was given, so the running order carries over: after
                ' Values at 40, an unnumbered member also gets 40, and members before any number
                ' get 0.
                If attr.Order <> 0 Then order = attr.Order
                props.Add(p)
                orders.Add(order)
            Next
        Next
        ' OrderBy is stable, so members with equal order keep their base-first declaration order.
        Return props.Select(Function(p, i) New With {p, .Order = orders(i)}).OrderBy(Function(x) x.Order).Select(Function(x) x.p).ToList()
    End Function

    ''' <summary>
    ''' Object counts as simple, so an Object-typed member is written as its text and read back as a
    ''' String.
    ''' </summary>
    Private Shared Function IsSimple(ByVal t As Type) As Boolean
        Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse t Is GetType(Object)
    End Function

    ''' <summary>
    ''' Formats values culture-independently so FromXml can read them back: a Boolean becomes
    ''' lowercase true or false, a Double 3.5 becomes "3.5" in any culture, and an enum becomes its
    ''' member name.
    ''' </summary>
    Private Shared Function ToXml(ByVal value As Object) As String
        If TypeOf value Is Date Then
            Dim d As Date = CDate(value)
            If d.TimeOfDay = TimeSpan.Zero Then Return d.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            Return System.Xml.XmlConvert.ToString(d, System.Xml.XmlDateTimeSerializationMode.RoundtripKind)
        ElseIf TypeOf value Is Boolean Then
            Return System.Xml.XmlConvert.ToString(CBool(value))
        ElseIf TypeOf value Is Double Then
            Return System.Xml.XmlConvert.ToString(CDbl(value))
        ElseIf TypeOf value Is IFormattable Then
            Return DirectCast(value, IFormattable).ToString(Nothing, System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return value.ToString
    End Function

    ''' <summary>
    ''' Reverses ToXml for the given type: a Nullable is parsed as its underlying type, an enum by
    ''' member name, and others by Convert.ChangeType with the invariant culture.
    ''' </summary>
    Private Shared Function FromXml(ByVal text As String, ByVal t As Type) As Object
        t = If(Nullable.GetUnderlyingType(t), t)
        If t Is GetType(Object) OrElse t Is GetType(String) Then Return text
        If t Is GetType(Date) Then Return System.Xml.XmlConvert.ToDateTime(text, System.Xml.XmlDateTimeSerializationMode.RoundtripKind)
        If t Is GetType(Boolean) Then Return System.Xml.XmlConvert.ToBoolean(text)
        If t.IsEnum Then Return [Enum].Parse(t, text)
        Return Convert.ChangeType(text, t, System.Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Writing"

    ''' <summary>
    ''' Writes the Fi2 attributes, then the content in order. Nothing and empty collections are
    ''' left out.
    ''' </summary>
    Private Shared Sub WriteMembers(ByVal writer As System.Xml.XmlWriter, ByVal obj As Object)
        ' Attributes must come first, because an XmlWriter cannot add attributes to an element
        ' once content has started.
        For Each p In obj.GetType.GetProperties
            Dim attr = AttributeOf(p)
            ' GetValue runs only for Fi2 attribute members; a Nothing value writes no attribute,
            ' so reading leaves that property as it was.
            Dim value = If(attr Is Nothing, Nothing, p.GetValue(obj, Nothing))
            If value IsNot Nothing Then writer.WriteAttributeString(attr.Name, ToXml(value))
        Next

        Dim prefix = ElementPrefix(obj.GetType)
        For Each p In ContentProperties(obj.GetType)
            Dim attr = ContentAttribute(p)
            Dim value = p.GetValue(obj, Nothing)
            ' A Nothing member writes no element; value-type members such as a Double are never
            ' Nothing and are always written.
            If value Is Nothing Then Continue For
            If TypeOf attr Is Fi2TextAttribute Then
                writer.WriteString(ToXml(value))
            ElseIf TypeOf attr Is Fi2CollectionAttribute Then
                Dim coll = DirectCast(attr, Fi2CollectionAttribute)
                Dim items = DirectCast(value, IList)
                If items.Count = 0 Then Continue For
                ' With a wrapper the items nest inside it, as fi2space_ids holding fi2_id; without
                ' one, each item repeats directly under the element, as fi2space_class.
                If coll.Wrapper.Length > 0 Then writer.WriteStartElement(Fi2Name(prefix, coll.Wrapper))
                For Each item In items
                    If item IsNot Nothing Then WriteElement(writer, Fi2Name(prefix, coll.Item), item)
                Next
                If coll.Wrapper.Length > 0 Then writer.WriteEndElement()
            Else
                WriteElement(writer, Fi2Name(prefix, attr.Name), value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' IXmlSerializable is tested first so a type with its own WriteXml is used; simple values
    ''' become text, and other objects are written by reflection.
    ''' </summary>
    Private Shared Sub WriteElement(ByVal writer As System.Xml.XmlWriter, ByVal name As String, ByVal value As Object)
        writer.WriteStartElement(name)
        If TypeOf value Is System.Xml.Serialization.IXmlSerializable Then
            DirectCast(value, System.Xml.Serialization.IXmlSerializable).WriteXml(writer)
        ElseIf IsSimple(value.GetType) Then
            writer.WriteString(ToXml(value))
        Else
            WriteMembers(writer, value)
        End If
        writer.WriteEndElement()
    End Sub

#End Region

#Region "Reading"

    ''' <summary>
    ''' Reads the element the reader is on, children matched by name in any order; unknown
    ''' children are skipped. Leaves the reader after the element's end.
    ''' </summary>
    Private Shared Sub ReadMembers(ByVal reader As System.Xml.XmlReader, ByVal obj As Object)
        reader.MoveToContent()
        For Each p In obj.GetType.GetProperties
            Dim attr = AttributeOf(p)
            Dim text = If(attr Is Nothing, Nothing, reader.GetAttribute(attr.Name))
            If text IsNot Nothing Then p.SetValue(obj, FromXml(text, p.PropertyType), Nothing)
        Next
        ' An empty element has no end tag, so one Read consumes it; ReadEndElement would fail
        ' here.
        If reader.IsEmptyElement Then
            reader.Read()
            Return
        End If

        Dim prefix = ElementPrefix(obj.GetType)
        Dim props = ContentProperties(obj.GetType)
        reader.Read()
        ' MoveToContent skips whitespace and comments; the loop runs until this element's end tag,
        ' handing child elements to ReadChild.
        Do While reader.MoveToContent <> System.Xml.XmlNodeType.EndElement
            If reader.NodeType = System.Xml.XmlNodeType.Element Then
                ReadChild(reader, obj, prefix, props)
            Else
                ' Text goes to the Fi2Text member if there is one, else it is discarded; when
                ' several text runs appear, the last one is kept.
                Dim textProp = props.Find(Function(x) TypeOf ContentAttribute(x) Is Fi2TextAttribute)
                Dim text = reader.ReadContentAsString
                If textProp IsNot Nothing Then textProp.SetValue(obj, FromXml(text, textProp.PropertyType), Nothing)
            End If
        Loop
        reader.ReadEndElement()
    End Sub

    ''' <summary>
    ''' Hands the child to the first content member, in writing order, whose name matches the local
    ''' name; namespaces are not compared, and an unmatched child is skipped with its subtree.
    ''' </summary>
    Private Shared Sub ReadChild(ByVal reader As System.Xml.XmlReader, ByVal obj As Object, ByVal prefix As String, ByVal props As List(Of System.Reflection.PropertyInfo))
        Dim name = reader.LocalName
        For Each p In props
            Dim attr = ContentAttribute(p)
            If TypeOf attr Is Fi2CollectionAttribute Then
                Dim coll = DirectCast(attr, Fi2CollectionAttribute)
                Dim itemName = Fi2Name(prefix, coll.Item)
                ' Without a wrapper each matching element adds one item, so items are read even
                ' when other children lie between them.
                If coll.Wrapper.Length = 0 AndAlso name = itemName Then
                    ReadItem(reader, HeldCollection(p, obj))
                    Return
                ElseIf coll.Wrapper.Length > 0 AndAlso name = Fi2Name(prefix, coll.Wrapper) Then
                    Dim items = HeldCollection(p, obj)
                    If reader.IsEmptyElement Then
                        reader.Read()
                        Return
                    End If
                    reader.Read()
                    Do While reader.MoveToContent = System.Xml.XmlNodeType.Element
                        If reader.LocalName = itemName Then ReadItem(reader, items) Else reader.Skip()
                    Loop
                    reader.ReadEndElement()
                    Return
                End If
            ElseIf TypeOf attr Is Fi2ElementAttribute AndAlso name = Fi2Name(prefix, attr.Name) Then
                p.SetValue(obj, ReadValue(reader, p.PropertyType), Nothing)
                Return
            End If
        Next
        reader.Skip()
    End Sub

    ''' <summary>
    ''' The collection a property holds, created when it is Nothing.
    ''' </summary>
    Private Shared Function HeldCollection(ByVal p As System.Reflection.PropertyInfo, ByVal obj As Object) As IList
        ' An existing collection, such as one a property initializer created, is added to;
        ' otherwise one is made with the parameterless constructor and stored.
        Dim items = p.GetValue(obj, Nothing)
        If items Is Nothing Then
            items = Activator.CreateInstance(p.PropertyType)
            p.SetValue(obj, items, Nothing)
        End If
        Return DirectCast(items, IList)
    End Function

    Private Shared Sub ReadItem(ByVal reader As System.Xml.XmlReader, ByVal items As IList)
        ' The item type is that of the Integer indexer, so for ClassCollection it is [Class].
        Dim itemType = items.GetType.GetProperty("Item", New Type() {GetType(Integer)}).PropertyType
        items.Add(ReadValue(reader, itemType))
    End Sub

    ''' <summary>
    ''' A simple type reads the element text and consumes the element; any other type is created
    ''' with its parameterless constructor and reads itself.
    ''' </summary>
    Private Shared Function ReadValue(ByVal reader As System.Xml.XmlReader, ByVal t As Type) As Object
        Dim plain = If(Nullable.GetUnderlyingType(t), t)
        If IsSimple(plain) Then Return FromXml(reader.ReadElementContentAsString, plain)
        Dim value = Activator.CreateInstance(plain)
        If TypeOf value Is System.Xml.Serialization.IXmlSerializable Then
            DirectCast(value, System.Xml.Serialization.IXmlSerializable).ReadXml(reader)
        Else
            ReadMembers(reader, value)
        End If
        Return value
    End Function

#End Region

End Class
