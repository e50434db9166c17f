''' <summary>
''' Runs two file operations against sample files in the Data folder beside the test binaries: a
''' 1.22 message must be detected and upgraded to 1.3, and validating an invalid file must log an
''' error naming fi2count.
''' </summary>
Public Class Fi2FileTests

    Private Shared ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

    <Fact>
    Public Sub Message122_IsDetectedAndUpgradedTo13()
        Dim source = Path.Combine(DataDir, "Fi2Message122.xml")
        Dim target = Path.GetTempFileName
        Assert.Equal(Utils.Fi2Version.Ver_1_22, Utils.GetFi2XmlVersion(source))

        Assert.True(Utils.UpgradeFi2Xml(source, target))
        Assert.Equal(Utils.Fi2Version.Ver_1_3, Utils.GetFi2XmlVersion(target))
    End Sub

    <Fact>
    Public Sub ValidateFile_LogsTheFaultAgainstTheNamedSchema()
        Dim log = Path.GetTempFileName
        Validator.ValidateFile(Path.Combine(DataDir, "Fi2Invalid.xml"), log)

        Dim text = File.ReadAllText(log)
        Assert.Contains("Error: ", text)
        Assert.Contains("fi2count", text)
    End Sub

End Class
