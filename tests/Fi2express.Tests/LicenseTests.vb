Public Class LicenseTests

    <Fact>
    Public Sub ValidateLicens_Refuses_WithAndWithoutLicenceFile()
        Settings.LicensePath = Path.Combine(Path.GetTempPath, "missing-fi2express.lic")
        Assert.Throws(Of ComponentModel.LicenseException)(Sub() IBLicenseProvider.ValidateLicens())

        Settings.LicensePath = Path.GetTempFileName
        File.WriteAllText(Settings.LicensePath, "not a licence")
        Assert.Throws(Of ComponentModel.LicenseException)(Sub() IBLicenseProvider.ValidateLicens())
    End Sub

End Class
