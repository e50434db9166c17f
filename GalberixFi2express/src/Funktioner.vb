Imports System.Xml
Imports System.Xml.Serialization

Public Class Funktioner
    Private Sub New()
    End Sub

#Region "ValidateClasslistCode"

    ''' <summary>
    ''' Returns one "id - code - OK/Fel" line for each code, so an object with several codes appears
    ''' several times and an object with no codes does not appear.
    ''' </summary>
    Public Shared Function ValidateClasslistCode(ByVal xmlPath As String, ByVal xpathObjects As String, ByVal xpathClasslist As String) As List(Of String)
        Dim xmldoc As New XmlDocument
        ' With no resolver, DTDs and external entities referenced by the file are not fetched
        ' during Load.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(xmlPath)

        Dim result As New List(Of String)
        Dim objectNodes As Xml.XmlNodeList = xmldoc.SelectNodes(xpathObjects)
        For Each objnode As XmlNode In objectNodes
            Dim nodeList As Xml.XmlNodeList = objnode.SelectNodes(xpathClasslist)
            ' An object without an id attribute is reported as "unknown".
            Dim name As String = If(objnode.Attributes("id") IsNot Nothing, objnode.Attributes("id").Value, "unknown")
            For Each node As XmlNode In nodeList
                Dim code As XmlNode = node.SelectSingleNode("fi2class_code")
                ' A classlist without a code has no code to check.
                If code Is Nothing Then Continue For
                ' Every code is checked against list CX001_002_002, ignoring case.
                Dim isValid = Galberix.Fi2express.Lists.List.CodeExistsInList(code.InnerText, "CX001_002_002", StringComparison.OrdinalIgnoreCase)
                result.Add(name & " - " & code.InnerText & " - " & If(isValid, "OK", "Fel"))
            Next
        Next
        Return result
    End Function

#End Region

#Region "FindObjectsFromXpath"

    ''' <summary>
    ''' Returnerar en lista av objekt som uppfyller den sista konstruktionen i en xpath.
    ''' Resten av xpath-konstruktionen används för att begränsa var i trädet sökningen utförs.
    ''' 
    ''' Exempel:
    ''' Ett Fi2express-dokument har strukturen F2XDOC/Fi2FastigObj/LPLikformighetsomrade/(...).
    ''' Nu söker vi ett LPLikformighetsomrade som har LPLikfKod 3.
    ''' Detta hämtas i en objektlista med följande kod:
    ''' 
    ''' Dim result = Funktioner.FindObjectsFromXpath("mydoc.xml", "F2XDOC/Fi2FastigObj/LPLikformighetsomrade[fi2lplikf_code=3]")
    ''' </summary>
    ''' <param name="xmlPath">Filepath till Xml-filen att söka i.</param>
    ''' <param name="xpath">Xpath-konstruktionen att söka med. Exempel: "F2XDOC/Fi2FastigObj/LPLikformighetsomrade[fi2lplikf_code=3]" skulle returnera alla LPLikformighetsomrade med koden 3.</param>
    Public Shared Function FindObjectsFromXpath(ByVal xmlPath As String, ByVal xpath As String) As List(Of Object)
        Dim type As Type = Nothing
        Dim result As New List(Of Object)

        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(xmlPath)
        Dim nodeList As XmlNodeList = doc.SelectNodes(xpath)
        Dim objAttribs As Object() = Nothing

        ' Only the last step selects the target type, e.g.
        ' "F2XDOC/Fi2FastigObj/LPLikformighetsomrade[fi2lplikf_code=3]" gives "LPLikformighetsomrade".
        Dim xpathPart As String = xpath.Split("/"c)(xpath.Split("/"c).Length - 1).Split("["c)(0)
        ' The root is named after that step so the serializer accepts each matched node as its
        ' document root.
        Dim xrAtt As New Serialization.XmlRootAttribute(xpathPart)
        ' The XmlElementAttribute entries on RelationalItem.Item serve as the table from element
        ' name to type.
        objAttribs = GetType(RelationalItem).GetProperty("Item").GetCustomAttributes(True)

        For Each attrib As Object In objAttribs
            If TypeOf attrib Is XmlElementAttribute Then
                Dim xea As XmlElementAttribute = DirectCast(attrib, XmlElementAttribute)
                ' Element names are matched ignoring case.
                If xea.ElementName.ToLower.Equals(xpathPart.ToLower) Then
                    type = xea.Type
                    Exit For
                End If
            End If
        Next

        ' An element name with no mapped type gives an empty list, not an error.
        If type Is Nothing Then Return result

        Dim serializer As New XmlSerializer(type, xrAtt)
        For Each node As XmlNode In nodeList
            result.Add(serializer.Deserialize(New XmlNodeReader(node)))
        Next
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Skapar en fil från en Base64-sträng.
    ''' </summary>
    ''' <returns>Returnerar true om det gick bra, false annars.</returns>
    Public Shared Function Base64ToFile(ByVal base64 As String, ByVal filePath As String) As Boolean
        ' Input that is not valid Base64 throws here, before the Try, so it is not turned into
        ' False.
        Dim imageBytes As Byte() = Convert.FromBase64String(base64)

        Dim fi As New IO.FileInfo(filePath)

        Dim stream As System.IO.FileStream = Nothing
        Dim binWriter As System.IO.BinaryWriter = Nothing
        Try
            ' An existing file at filePath is overwritten.
            stream = System.IO.File.Create(filePath)
            binWriter = New System.IO.BinaryWriter(stream)
            binWriter.Write(imageBytes)
        Catch ex As Exception
            ' The Finally block still runs after this Return, closing the writer before the
            ' stream.
            Return False
        Finally
            If Not binWriter Is Nothing Then
                binWriter.Close()
            End If
            If Not stream Is Nothing Then
                stream.Close()
            End If

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returnerar en Base64-sträng av en viss fil.
    ''' </summary>
    Public Shared Function FileToBase64(ByVal filePath As String) As String
        Dim fi As New IO.FileInfo(filePath)

        Dim stream As System.IO.FileStream = Nothing
        Dim binReader As System.IO.BinaryReader = Nothing

        Try
            stream = System.IO.File.OpenRead(filePath)
            binReader = New System.IO.BinaryReader(stream)

            ' CInt throws for files larger than Integer.MaxValue bytes, and the Catch turns that
            ' into Nothing.
            Dim buffer(CInt(fi.Length) - 1) As Byte
            Dim bytesRead As Integer = binReader.Read(buffer, 0, CInt(fi.Length))

            ' There is only one Read; if it returns fewer bytes than the file length, the result
            ' is Nothing.
            If bytesRead = fi.Length Then

                Return Convert.ToBase64String(buffer)
            End If

        Catch ex As Exception
            Return Nothing
        Finally
            If Not binReader Is Nothing Then
                binReader.Close()
            End If
            If Not stream Is Nothing Then
                stream.Close()
            End If

        End Try
        Return Nothing
    End Function

End Class
