''' <summary>
''' Both a missing licence file and a file that is not a licence must make ValidateLicens throw; the
''' shared Licence collection keeps this from running beside other tests that change
''' Settings.LicensePath.
''' </summary>
<Collection("Licence")>
Public Class LicenseTests

    <Fact>
    Public Sub ValidateLicens_Refuses_WithAndWithoutLicenceFile()
        Settings.LicensePath = Path.Combine(Path.GetTempPath, "missing-fi2express.lic")
        Assert.Throws(Of ComponentModel.LicenseException)(Sub() IBLicenseProvider.ValidateLicens())

        Dim licence = Path.GetTempFileName
        File.WriteAllText(licence, "not a licence")
        Settings.LicensePath = licence
        Assert.Throws(Of ComponentModel.LicenseException)(Sub() IBLicenseProvider.ValidateLicens())
    End Sub

End Class
