''' <summary>
''' Loads class lists from the sample Data folder and checks the item tree, its parent links and
''' reference URLs, the Classlist cache, code lookup below group items, and a list built in code,
''' written to a temporary file and loaded back.
''' </summary>
Public Class ListsTests

    ''' <summary>
    ''' A file URI ending in a separator, so names combined with it resolve inside the Data folder
    ''' rather than beside it.
    ''' </summary>
    Friend Shared ReadOnly DataFolder As String = New Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") & Path.DirectorySeparatorChar).AbsoluteUri

    Friend Shared Sub UseLocalClasslists()
        ' Points the Lists settings at the Data folder, so Classlist and CodeExistsInList read the
        ' sample lists there.
        Galberix.Fi2express.Lists.My.Settings.ClasslistAddress = DataFolder
    End Sub

    <Fact>
    Public Sub LoadByIdFromFolder_FindsItemParentAndReference()
        Dim loaded As List = List.Load("CX001_002_002", DataFolder)

        Assert.Equal("CX001_002_002", loaded.Metadata.Identity)
        Dim group As Listitem = loaded.Validationlist.Listitems(0)
        ' The first item is a group with no code; the coded items sit below it.
        Assert.Null(group.Value)
        Dim kitchen As Listitem = group.Listitems("B01")
        Assert.Equal("Kök", kitchen.Description)
        Assert.Same(group, kitchen.Parent)
        Assert.Same(loaded.Validationlist, group.Parent)
        Assert.Equal("http://example.org/bbr", List.GetReferenceListUrl(kitchen, kitchen.References(0).Id))
    End Sub

    <Fact>
    Public Sub ClasslistLoad_ReadsTheSettingsFolderOnceThenTheCache()
        UseLocalClasslists()
        Dim first As List = Classlist.Load("CX001_002_002")
        Assert.Equal(2, first.Validationlist.FlattenList().Cast(Of Listitem).Count())
        ' The second Load must return the very instance of the first, from the cache.
        Assert.Same(first, Classlist.Load("CX001_002_002"))
    End Sub

    <Fact>
    Public Sub CodeExistsInListAndValidateClasslistCode_LookBelowGroupsByListId()
        UseLocalClasslists()
        ' The lower-case code must still be found below the group.
        Assert.True(List.CodeExistsInList("b02", "CX001_002_002"))
        Assert.False(List.CodeExistsInList("B03", "CX001_002_002"))
        Dim lines = Galberix.Fi2express.Funktioner.ValidateClasslistCode(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Fi2Classes.xml"), "//fi2space", "fi2space_class")
        Assert.Equal({"R1 - B02 - OK", "R2 - X9 - Fel"}, lines)
    End Sub

    <Fact>
    Public Sub ListBuiltInCode_WrittenAndLoadedBack()
        Dim built As New List("L1")
        built.Metadata = New Metadata("L1", "Test", "1", "2026-12-15", "Anna", "Firma")
        built.ReferenceLists.Add("R1", "BBR", "http://example.org/bbr")
        Dim group As Listitem = built.Validationlist.Listitems.Add(Nothing, "Grupp")
        group.Listitems.Add("A1", "Ett").References.Add("R1", "1:1")
        ' A unique temporary name; the Finally block deletes the file even when an assertion
        ' fails.
        Dim file As String = Path.Combine(Path.GetTempPath(), "fi2list_" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            Assert.True(built.WriteXml(file))
            Dim loaded As List = List.Load(file)
            Dim item As Listitem = loaded.Validationlist.Listitems(0).Listitems("A1")
            Assert.Equal("Ett", item.Description)
            Assert.Equal("Anna", loaded.Metadata.Author.Name)
            Assert.Equal("http://example.org/bbr", List.GetReferenceListUrl(item, "R1"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
