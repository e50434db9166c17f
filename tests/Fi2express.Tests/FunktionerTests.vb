''' <summary>
''' Checks two Funktioner helpers: an XPath lookup in a sample spaces file must return one Space per
''' matching element, in document order, and none when nothing matches; a Base64 round trip must
''' restore a file's bytes.
''' </summary>
Public Class FunktionerTests

    Private Shared ReadOnly SpacesPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Fi2Spaces.xml")

    <Fact>
    Public Sub FindObjectsFromXpath_ReadsEachMatch_AndNoneWithoutOne()
        Dim found = Funktioner.FindObjectsFromXpath(SpacesPath, "fi2spacelist/fi2space")
        Assert.Equal({"R1", "R2"}, found.Select(Function(o) CType(o, Space).IdAttribute))
        Assert.Equal("Kök", CType(found(0), Space).Name)

        Assert.Single(Funktioner.FindObjectsFromXpath(SpacesPath, "fi2spacelist/fi2space[@id='R2']"))
        Assert.Empty(Funktioner.FindObjectsFromXpath(SpacesPath, "fi2spacelist/fi2floor"))
    End Sub

    <Fact>
    Public Sub Base64_FromFileAndBack_GivesTheSameBytes()
        ' Zero and 255 cover both ends of the byte range.
        Dim bytes As Byte() = {0, 1, 127, 250, 255}
        Dim source = Path.GetTempFileName, target = Path.GetTempFileName
        File.WriteAllBytes(source, bytes)

        Assert.True(Funktioner.Base64ToFile(Funktioner.FileToBase64(source), target))
        Assert.Equal(bytes, File.ReadAllBytes(target))
    End Sub

End Class
