Public Class ListsTests

    Private Shared ReadOnly DataFolder As String = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") & Path.DirectorySeparatorChar).AbsoluteUri

    <Fact>
    Public Sub LoadByIdFromFolder_FindsItemParentAndReference()
        Dim loaded As List = List.Load("CX001_001_001", DataFolder)

        Assert.Equal("CX001_001_001", loaded.Metadata.Identity)
        Dim group As Listitem = loaded.Validationlist.Listitems(0)
        Assert.Null(group.Value)
        Dim kitchen As Listitem = group.Listitems("B01")
        Assert.Equal("Kök", kitchen.Description)
        Assert.Same(group, kitchen.Parent)
        Assert.Same(loaded.Validationlist, group.Parent)
        Assert.Equal("http://example.org/bbr", List.GetReferenceListUrl(kitchen, kitchen.References(0).Id))
    End Sub

End Class
