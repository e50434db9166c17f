Public Class Validator
    ''' <summary>
    ''' Validates the file against the schemas its xsi:schemaLocation names (resolved from the
    ''' file's folder) and writes each error and warning to the log at logPath.
    ''' </summary>
    Public Shared Sub ValidateFile(ByVal xmlPath As String, ByVal logPath As String)
        Messagebase.BeginLog(logPath)
        Dim doc As New System.Xml.XmlDocument
        doc.Load(xmlPath)
        Dim locations = doc.DocumentElement.GetAttribute("schemaLocation", Messagebase.XsiNamespace).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Dim baseUri As New Uri(System.IO.Path.GetFullPath(xmlPath))
        For i As Integer = 0 To locations.Length - 2 Step 2
            doc.Schemas.Add(locations(i), New Uri(baseUri, locations(i + 1)).AbsoluteUri)
        Next
        doc.Validate(AddressOf Messagebase.ValidationEventHandler)
        Messagebase.EndLog()
    End Sub
End Class
