' Reads the license file, decrypts it through a native library chosen by process bitness, and
' deserializes the decrypted bytes as XML into an IBLicense. Each public check calls GetLicense
' afresh, so every call rereads and decrypts the file. Failures, from a missing file to unreadable
' XML, surface as a LicenseException. ValidateApplication then tests whether the license's
' semicolon-separated application list names the requested application.
Imports System.Text
Imports System.IO
Imports System.ComponentModel
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

''' <summary>
''' Read back with XmlSerializer, which runs the parameterless constructor first, so a field absent
''' from the decrypted XML keeps its default; a missing ValidUntil stays at the day before today.
''' </summary>
<Serializable()> _
Public Class IBLicense
    Public Application As String
    Public Customer As String
    Public SerialNumber As String
    Public ValidUntil As Date

    Public Sub New()
        Application = Nothing
        Customer = Nothing
        SerialNumber = Nothing
        ValidUntil = Date.Today.AddDays(-1)
    End Sub
End Class

Public Class IBLicenseProvider

    ''' <summary>
    ''' 32-bit and 64-bit native decrypt entry points with identical arguments; the decrypted bytes
    ''' are written into outstr.
    ''' </summary>
    <DllImport("DecLib.dll", EntryPoint:="?Decrypt@SecurityFunctions@@YAXPAEH00H@Z", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Sub dllDecrypt(ByVal decstr As Byte(), ByVal size As Int32, ByVal outstr As Byte(), ByVal pubkey As Byte(), ByVal publen As Int32)
    End Sub

    <DllImport("DecLibx64.dll", EntryPoint:="?Decrypt@SecurityFunctions@@YAXPEAEH00H@Z", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Sub dllDecryptx64(ByVal decstr As Byte(), ByVal size As Int32, ByVal outstr As Byte(), ByVal pubkey As Byte(), ByVal publen As Int32)
    End Sub

#Region "Public Shared"
    Private Shared ReadOnly Property PubKey() As String
        Get
            Return "YOUR_LICENSE_KEY"
        End Get
    End Property

    Public Shared Function GetLicense() As IBLicense
        If Not System.IO.File.Exists(Settings.LicensePath) Then
            Throw New LicenseException(Nothing, Nothing, "Kan inte hitta någon licensfil (fi2express.lic, " + Settings.LicensePath + ")", Nothing)
        End If

        Dim buffer As Byte() = System.IO.File.ReadAllBytes(Settings.LicensePath)
        ' VB array bounds are inclusive, so this allocates buffer.Length + 1 bytes for the
        ' decrypted output.
        Dim data As Byte() = New Byte(buffer.Length) {}
        Try
            ' IntPtr.Size is 8 in a 64-bit process, which selects the x64 library; any load or
            ' call failure becomes a LicenseException without the original exception attached.
            If IntPtr.Size > 4 Then
                dllDecryptx64(buffer, buffer.Length, data, System.Text.Encoding.ASCII.GetBytes(PubKey), PubKey.Length)
            Else
                dllDecrypt(buffer, buffer.Length, data, System.Text.Encoding.ASCII.GetBytes(PubKey), PubKey.Length)
            End If
        Catch ex As Exception
            Throw New LicenseException(Nothing, Nothing, "Gick inte att dekryptera licensen", Nothing)
        End Try

        Dim license As IBLicense = Nothing
        Dim memStream As System.IO.MemoryStream = New System.IO.MemoryStream(data)
        Dim myXmlSerializer As XmlSerializer = New XmlSerializer(GetType(IBLicense))
        ' Deserialization errors, such as output that is not IBLicense XML, are rethrown as a
        ' LicenseException.
        Try
            license = DirectCast(myXmlSerializer.Deserialize(memStream), IBLicense)
        Catch ex As Exception
            Throw New LicenseException(Nothing, Nothing, "Ingen giltig licens hittades", Nothing)
        End Try
        memStream.Close()

        Return license
    End Function

    Public Shared Function ValidateLicens() As Boolean
        Dim license As IBLicense
        license = GetLicense()
        If license Is Nothing Then
            Throw New LicenseException(Nothing, Nothing, "Ingen giltig licens hittades", Nothing)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Example: Application "A;B" with an app whose ToString is "B" returns True, but "A; B" does
    ''' not, because the split keeps the space and matching is exact and case-sensitive; a license
    ''' without Application makes Split throw.
    ''' </summary>
    Public Shared Function ValidateApplication(ByVal app As IBLicenseApplications) As Boolean
        Dim license As IBLicense
        license = GetLicense()
        If license Is Nothing Then
            Throw New LicenseException(Nothing, Nothing, "Ingen giltig licens hittades", Nothing)
        End If

        Dim currentAppString As String
        Dim licAppStrings() As String

        currentAppString = app.ToString
        licAppStrings = license.Application.Split(New [Char]() {";"c})

        If licAppStrings.Contains(currentAppString) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class
