''' <summary>
''' Round-trips Fi2 objects through XmlSerializer, which calls the ObjectBase ReadXml and WriteXml:
''' a space with ids, a class and an area holding polygons, a single area through the Utils element
''' helpers, and sender references of a message header. Each test writes, checks names or values,
''' and reads back.
''' </summary>
Public Class Fi2SerializationTests

    ''' <summary>
    ''' The root name is passed in because XmlSerializer writes the root element itself and only
    ''' then calls WriteXml for the content.
    ''' </summary>
    Private Shared Function Write(ByVal obj As Object, ByVal root As String) As String
        Dim text As New StringWriter
        Call New XmlSerializer(obj.GetType, New XmlRootAttribute(root)).Serialize(text, obj)
        Return text.ToString
    End Function

    <Fact>
    Public Sub SpaceTree_WritesFi2NamesAndReadsBackEqual()
        Dim space As New Space With {.IdAttribute = "R1", .Name = "Kök"}
        space.Ids.Add("1001", "Rumsnummer")
        space.Classes.Add(New [Class]("B01", Nothing, Nothing))
        Dim shape As New Shape
        Dim outer As New Polygon
        outer.Vertices.Add(New Vertex With {.X = 0, .Y = 0})
        outer.Vertices.Add(New Vertex With {.X = 4, .Y = 3.5})
        Dim holes As New Polygon
        Dim hole As New Interference
        hole.Vertices.Add(New Vertex With {.X = 1, .Y = 1})
        holes.Interferences.Add(hole)
        shape.Polygons.Add(outer)
        shape.Polygons.Add(holes)
        space.Areas.Add("BRA", 12.5D, "m2").Shapes.Add(shape)

        Dim xml = Write(space, "fi2space")
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        ' Sysids and values stay empty and so are left out; the rest follow Fi2 order, ids before
        ' class before name.
        Assert.Equal({"fi2space_ids", "fi2space_class", "fi2space_name", "fi2space_area"}, doc.DocumentElement.ChildNodes.Cast(Of XmlNode).Select(Function(n) n.Name))
        Assert.Equal("1001", doc.SelectSingleNode("/fi2space/fi2space_ids/fi2_id[@usage='Rumsnummer']").InnerText)
        Assert.Equal("B01", doc.SelectSingleNode("/fi2space/fi2space_class/fi2class_code").InnerText)
        Assert.Equal("m2", doc.SelectSingleNode("//fi2area_value/@unit").Value)
        ' XmlConvert writes the Double 3.5 as "3.5" whatever the current culture.
        Assert.Equal("3.5", doc.SelectSingleNode("//fi2area_shape/fi2polygon[1]/fi2vertex[2]/@y").Value)
        Assert.Equal("1", doc.SelectSingleNode("//fi2area_shape/fi2polygon[2]/fi2interference/fi2vertex/@x").Value)

        Dim back = CType(New XmlSerializer(GetType(Space), New XmlRootAttribute("fi2space")).Deserialize(New StringReader(xml)), Space)
        Assert.Equal(2, back.Areas(0).Shapes(0).Polygons.Count)
        ' Writing the read-back object must give the same text, so reading loses or reorders
        ' nothing in the tree.
        Assert.Equal(xml, Write(back, "fi2space"))
    End Sub

    <Fact>
    Public Sub SingleElement_SerializesAndDeserializes()
        Dim element = Utils.SerializeFi2Element(New Area("BRA", 12.5D, "m2"), "fi2area")
        Assert.Equal("BRA", element("fi2area_code").InnerText)

        Dim back = Utils.DeserializeFi2Element(Of Area)(element, "fi2area")
        Assert.Equal("BRA", back.Code)
        Assert.Equal(12.5, back.Value.Value)
        Assert.Equal("m2", back.Value.Unit)
    End Sub

    <Fact>
    Public Sub SenderReferences_ReadBackAsWritten()
        Dim header As New Messageheader
        header.Sender.References.Add("F.V", "R1")
        Dim xml = Write(header, "fi2messageheader")

        Dim back = CType(New XmlSerializer(GetType(Messageheader), New XmlRootAttribute("fi2messageheader")).Deserialize(New StringReader(xml)), Messageheader)
        Assert.Equal({"F.V"}, back.Sender.References.Select(Function(r) r.Code))
    End Sub

    <Fact>
    Public Sub ValueClone_KeepsANumberContent()
        Dim value As New Value("BRA")
        value.ValueData.Content = 12.5
        ' Equal(Of Object) compares boxed values, so the clone must keep a Double, not its text.
        Assert.Equal(Of Object)(12.5, CType(value.Clone, Value).ValueData.Content)
    End Sub

End Class
