''' <summary>
''' Builds property message data with one property, structure, floor and space, four views over them
''' and two apparea entries, then requires that writing, reading back and writing again give
''' identical text, also from one-line input, and checks the values read. It also requires that an
''' unknown view number fails and that a Propertymessage refuses to start without a licence file;
''' the Licence collection keeps it apart from other tests changing the shared licence path.
''' </summary>
<Collection("Licence")>
Public Class PropertymessageTests

    ''' <summary>
    ''' One serializer for all tests, rooted at fi2messagedata in the message target namespace.
    ''' </summary>
    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(PropertymessageData), New XmlRootAttribute("fi2messagedata") With {.Namespace = Messagebase.TargetNamespace})

    ' Indented, as Save writes a message, or on one line, as another system may write it.
    Private Shared Function Write(ByVal data As PropertymessageData, Optional ByVal indent As Boolean = True) As String
        Dim text As New StringWriter
        Serializer.Serialize(XmlWriter.Create(text, New XmlWriterSettings With {.Indent = indent}), data)
        Return text.ToString
    End Function

    ' Read as Load reads: whitespace nodes are reported.
    Private Shared Function Read(ByVal xml As String) As PropertymessageData
        Return CType(Serializer.Deserialize(New XmlTextReader(New StringReader(xml))), PropertymessageData)
    End Function

    <Fact>
    Public Sub MessageData_WrittenIndentedOrNot_ReadsBackEqual()
        Dim data As New PropertymessageData
        Dim prop As New [Property] With {.IdAttribute = "P1"}
        Dim struct As New [Structure] With {.IdAttribute = "S1"}
        Dim floor As New Floor With {.IdAttribute = "F1", .Name = "Plan 1"}
        Dim space As New Space With {.IdAttribute = "R1", .Name = "Kök"}
        space.Areas.Add("BRA", 12.5D, "m2")
        data.DataList.Properties.Add(prop)
        data.DataList.Structures.Add(struct)
        data.DataList.Floors.Add(floor)
        data.DataList.Spaces.Add(space)

        ' Each view item added is returned, so the property, structure, floor and space nest as a
        ' chain under one view.
        Dim propItem = data.ViewList.Add(6).ViewItems.Add(prop)
        propItem.IdAttribute = "VP1"
        With propItem.Identification
            .IdAttribute = "IP1"
            .UsageAttribute = "GUID"
            .Name = "Fastighet"
            .Class = New [Class]("FAST", Nothing, Nothing)
            .ViewIds.Add(New ViewId With {.Viewname = "fi2propertyview_005", .Usage = "main", .Value = "V5"})
        End With
        Dim structItem = propItem.ViewItems.Add(struct)
        ' An apparea item as the last child of an identification.
        structItem.Identification.AppareaItems.Add(New ItemAppareaItem With {.Usage = "ritning", .Id = "A1"})
        structItem.ViewItems.Add(floor).ViewItems.Add(space)
        ' Add(0) returns a PropertyViewFlat, whose items are identifications rather than nested
        ' view items.
        Dim flat = CType(data.ViewList.Add(0), PropertyViewFlat)
        flat.Guid = "G1"
        flat.Id = "VF"
        flat.Usage = "flat"
        flat.PropertyViewItems.Add(New ItemIdentification With {.IdAttribute = "I1", .ItemId = "R1", .Name = "Kök"})
        data.ViewList.Add(5)
        ' Items added by entity to a custom view are untyped, nested ones too.
        data.ViewList.Add().ViewItems.Add(prop).ViewItems.Add(struct)
        data.AppareaList.Add(New AppareaItem With {.Id = "A1", .Owner = "Ägare", .Usage = "DOKUMENT", .Data = "<doc><title>Ritning</title></doc>"})
        ' Data of several elements side by side, as read from another system's message.
        data.AppareaList.Add(New AppareaItem With {.Id = "A2", .Data = "<page>1</page><page>2</page>"})

        ' Three writes must match: the original, the read-back copy, and a copy read from one-line
        ' output, so whitespace between elements changes nothing.
        Dim xml = Write(data)
        Dim back = Read(xml)
        Assert.Equal(xml, Write(back))
        Assert.Equal(xml, Write(Read(Write(data, False))))

        Assert.Equal("Kök", back.DataList.Spaces(0).Name)
        ' Four views were added: numbered 6, 0 and 5, and one custom view from Add without a
        ' number.
        Assert.Equal(4, back.ViewList.Count)
        Assert.Equal("A1", back.ViewList(0).ViewItems(0).ViewItems(0).Identification.AppareaItems(0).Id)
        ' An item added to the custom view is written as fi2untypeditem, naming its entity in
        ' itemtype, and read back as an UntypedViewItem.
        Assert.Contains("<fi2untypeditem itemtype=""Structure""", xml)
        Assert.IsType(Of UntypedViewItem)(back.ViewList(3).ViewItems(0).ViewItems(0))
        Dim propBack = back.ViewList(0).ViewItems(0)
        Assert.Equal("VP1", propBack.IdAttribute)
        Assert.Equal({"IP1", "GUID", "Fastighet", "FAST", "P1"}, {propBack.Identification.IdAttribute, propBack.Identification.UsageAttribute, propBack.Identification.Name, propBack.Identification.Class.Code, propBack.Identification.ItemId})
        Assert.Equal({"fi2propertyview_005", "main", "V5"}, {propBack.Identification.ViewIds(0).Viewname, propBack.Identification.ViewIds(0).Usage, propBack.Identification.ViewIds(0).Value})
        Assert.Equal("R1", propBack.ViewItems(0).ViewItems(0).ViewItems(0).Identification.ItemId)
        Dim flatBack = CType(back.ViewList(1), PropertyViewFlat)
        Assert.Equal({"G1", "VF", "flat", "Kök"}, {flatBack.Guid, flatBack.Id, flatBack.Usage, flatBack.PropertyViewItems(0).Name})
        Assert.Equal("Ägare", back.AppareaList(0).Owner)
        ' Apparea data is kept as markup text, so it is checked with Contains rather than compared
        ' whole.
        Assert.Contains("<title>Ritning</title>", CStr(back.AppareaList(0).Data))
        ' Data holding several sibling elements must come back with all of them.
        Assert.Contains(">2</page>", CStr(back.AppareaList(1).Data))

        ' A view number outside the known ones throws TypeLoadException.
        Assert.Throws(Of TypeLoadException)(Sub() data.ViewList.Add(10))
    End Sub

    <Fact>
    Public Sub Propertymessage_IsRefusedWithoutLicence()
        Settings.LicensePath = Path.Combine(Path.GetTempPath, "missing-fi2express.lic")
        ' Constructing a Propertymessage checks the licence, so a missing file makes the
        ' constructor throw.
        Assert.Throws(Of ComponentModel.LicenseException)(Function() New Galberix.Fi2express.Propertymessage.Propertymessage())
    End Sub

End Class
