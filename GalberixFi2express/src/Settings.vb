Public Class Settings
    ''' <summary>
    ''' The licence file IBLicenseProvider reads; a bare file name is taken from the current folder.
    ''' </summary>
    Public Shared Property LicensePath As String = "fi2express.lic"
End Class
