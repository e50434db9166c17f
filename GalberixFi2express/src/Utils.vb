''' <summary>
''' Helpers for FI2 XML: mapping version strings to and from the Fi2Version enum, detecting a
''' document's version, upgrading a document to the current version, converting fi2 objects to and
''' from XmlElement, and setting a property by its fi2 element or attribute name through reflection.
''' Upgrading first calls GetFi2XmlVersion on the input stream, rewinds it, loads it again, rewrites
''' the root attributes with WriteDocumentElementAttributes, and then sets or inserts the header's
''' fi2version to CurrentFi2XmlVersionString. The only shared state is a per-type cache of
''' XmlSerializer instances used by DeserializeFi2Element.
''' </summary>
Public Class Utils

    ''' <summary>
    ''' This is the version written into upgraded documents, and CurrentFi2XmlVersion maps it to
    ''' Ver_1_3.
    ''' </summary>
    Public Shared ReadOnly CurrentFi2XmlVersionString As String = "1.3"

    Public Enum Fi2Version
        Unknown = 0
        Ver_1_22
        Ver_1_3
    End Enum

    Public Enum Fi2CustomAttributeType
        Element
        Attribute
    End Enum


    Public Shared ReadOnly Property CurrentFi2XmlVersion() As Utils.Fi2Version
        Get
            Return StringToFi2Version(Utils.CurrentFi2XmlVersionString)
        End Get
    End Property

    Public Shared Function StringToFi2Version(ByVal verstring As String) As Utils.Fi2Version
        ' Only an exact string matches, so "1.30" or " 1.3" give Unknown here; this is why
        ' GetFi2XmlVersion normalises the number first.
        Select Case verstring
            Case "1.22"
                Return Utils.Fi2Version.Ver_1_22
            Case "1.3"
                Return Utils.Fi2Version.Ver_1_3
            Case Else
                Return Utils.Fi2Version.Unknown
        End Select
    End Function

    Public Shared Function Fi2VersionToString(ByVal ver As Utils.Fi2Version) As String
        Select Case ver
            Case Utils.Fi2Version.Ver_1_22
                Return "1.22"
            Case Utils.Fi2Version.Ver_1_3
                Return "1.3"
            Case Else
                ' Unknown has no string form.
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Updates the filePath'ed Fi2'xml to current Fi2'xml schema version
    ''' </summary>
    ''' <param name="filePath">OBSOLETE - use UpgradeFi2Xml method</param>
    Public Shared Function UpdateToCurrentFi2XmlVersion(ByVal filePath As String) As Boolean
        ' Returns False without reading or writing the file, and UpgradeFi2Xml does the work.
        Return False
    End Function


    ''' <summary>
    '''  Upgrades the specified FI2 XML to its current version.
    ''' </summary>
    ''' <param name="filePath">The Path of the FI2 XML file</param>
    ''' <param name="outPath">The Path to the upgraded FI2 XML file</param>
    Public Shared Function UpgradeFi2Xml(ByVal filePath As String, ByVal outPath As String) As Boolean
        ' A missing input throws before any stream opens, so no output file is created.
        If Not IO.File.Exists(filePath) Then Throw New IO.FileNotFoundException("File not found", filePath)

        ' The input is opened outside the Try, so if creating the output fails, the Finally still
        ' closes the input; the output is created or truncated.
        Dim fileStream As New IO.FileStream(filePath, IO.FileMode.Open)
        Dim outStream As IO.FileStream = Nothing

        Try
            outStream = New IO.FileStream(outPath, IO.FileMode.Create, IO.FileAccess.Write)
            Return UpgradeFi2Xml(fileStream, outStream)
        Finally
            If outStream IsNot Nothing Then outStream.Close()
            fileStream.Close()
        End Try

    End Function

    ''' <summary> 
    '''  Upgrades the specified FI2 XML to its current version.
    ''' </summary>
    ''' <param name="inStream">Stream of unupgraded FI2 XML</param>
    ''' <param name="outStream">Output stream of upgraded XML</param>
    Public Shared Function UpgradeFi2Xml(ByVal inStream As IO.Stream, ByVal outStream As IO.Stream) As Boolean
        ' Version detection reads the whole stream, so the stream must be seekable to be rewound
        ' for the second load.
        Dim ver As Utils.Fi2Version = Utils.GetFi2XmlVersion(inStream)
        inStream.Seek(0, IO.SeekOrigin.Begin)

        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
        ' With no resolver, Load fetches no external DTD or entity.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(inStream)

        If xmlDoc Is Nothing Then
            Return False
        End If

        If xmlDoc.DocumentElement Is Nothing Then
            Return False
        End If

        Dim node As Xml.XmlNode = xmlDoc.DocumentElement
        Dim fi2ns As String = Messagebase.TargetNamespace
        Dim schemaName As String = Nothing

        'Get xsd-file-name from current document
        Select Case ver
            ' Each supported version takes the schema file name from its own location attribute
            ' and then replaces all root attributes; any other version returns False with nothing
            ' written.
            Case Utils.Fi2Version.Ver_1_22
                ' The attribute is looked up by its prefixed name, so it is found only when the
                ' document uses the xsi prefix; a missing one throws rather than returning False.
                Dim xsiNoNamespaceAttrib As Xml.XmlAttribute = xmlDoc.DocumentElement.Attributes("xsi:noNamespaceSchemaLocation")
                If xsiNoNamespaceAttrib Is Nothing Then
                    Throw New Exceptions.HeaderException("xsi:noNamespaceSchemaLocation is missing")
                End If

                ' The last segment is the file name: for "N/a/S.xsd", schemaName is "S.xsd".
                Dim pathParts As String() = xsiNoNamespaceAttrib.Value.Split("/"c)

                If pathParts.Count > 0 Then
                    schemaName = pathParts(pathParts.Count - 1)
                Else
                    schemaName = xsiNoNamespaceAttrib.Value
                End If

                ' A location without a trailing .xsd file name stops the upgrade before anything
                ' is written.
                If Not schemaName.EndsWith(".xsd") Then
                    Return False
                End If

                WriteDocumentElementAttributes(xmlDoc, fi2ns, schemaName)
            Case Utils.Fi2Version.Ver_1_3
                ' The 1.3 form holds a namespace and a location separated by a space, and
                ' splitting on "/" still ends with the file name.
                Dim xsiSchemaLoc As Xml.XmlAttribute = xmlDoc.DocumentElement.Attributes("xsi:schemaLocation")

                If xsiSchemaLoc Is Nothing Then
                    Return False
                End If

                Dim pathParts As String() = xsiSchemaLoc.Value.Split("/"c)

                If pathParts.Count > 0 Then
                    schemaName = pathParts(pathParts.Count - 1)
                Else
                    schemaName = xsiSchemaLoc.Value
                End If

                If Not schemaName.EndsWith(".xsd") Then
                    Return False
                End If

                WriteDocumentElementAttributes(xmlDoc, fi2ns, schemaName)
            Case Else
                Return False
        End Select

        ' Nodes keep the namespace they were loaded with, not the xmlns just rewritten, so the
        ' query binds the detected version's namespace; 1.22 input is queried with unprefixed
        ' names, which in XPath match only elements in no namespace.
        Dim nsAlias As String = "ns:"
        If ver = Utils.Fi2Version.Ver_1_22 Then
            nsAlias = ""
        End If
        Dim nsManager As New Xml.XmlNamespaceManager(xmlDoc.NameTable)
        nsManager.AddNamespace("ns", "http://www.fi2.se/schemas/" & Utils.Fi2VersionToString(ver))
        node = xmlDoc.DocumentElement.SelectSingleNode(nsAlias & "fi2messageheader/" & nsAlias & "fi2version", nsManager)
        If Not node Is Nothing Then
            ' An existing fi2version element is overwritten whatever it held, so "1.22" becomes
            ' "1.3".
            node.InnerText = Utils.CurrentFi2XmlVersionString
        Else
            node = xmlDoc.DocumentElement.SelectSingleNode(nsAlias & "fi2messageheader", nsManager)
            If node Is Nothing Then
                Return False
            End If
            ' A missing header returns False just above; otherwise a new fi2version element in the
            ' target namespace is appended as the header's last child.
            Dim versionNode As Xml.XmlNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, Nothing, "fi2version", fi2ns)
            versionNode.InnerText = Utils.CurrentFi2XmlVersionString
            node.AppendChild(versionNode)
        End If

        ' Output is written only here, so every False path and every throw leaves outStream
        ' unwritten.
        xmlDoc.Save(outStream)

        Return True

    End Function


    ''' <summary>
    ''' Serializes any fi2 object to XmlElement. This is useful when you want to inject fi2 data
    ''' into XmlDocument.
    ''' </summary>
    ''' <param name="obj">The object to be serialized</param>
    ''' <param name="rootName">The Root tag of the XmlElement</param>
    ''' <returns>A new XmlElement</returns>
    ''' <remarks>The obj parameter is needed because can be any fi2object</remarks>
    Public Shared Function SerializeFi2Element(ByRef obj As Object, ByVal rootName As String) As Xml.XmlElement
        Dim root As Xml.Serialization.XmlRootAttribute
        root = New Xml.Serialization.XmlRootAttribute(rootName)

        ' rootName replaces the type's own root element name, so any fi2 object can be wrapped in
        ' a chosen tag; a Nothing obj throws on GetType.
        Dim xs As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(obj.GetType, root)

        Dim ms As New IO.MemoryStream
        Dim sr As IO.StreamWriter = New IO.StreamWriter(ms)

        xs.Serialize(sr, obj)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Dim tr As IO.StreamReader = New IO.StreamReader(ms)

        Dim xmlText As String = tr.ReadToEnd
        sr.Close()

        Dim xmlDoc As New Xml.XmlDocument
        ' Loading the text again yields an element owned by this new XmlDocument, so a caller must
        ' ImportNode it before appending it to another document.
        xmlDoc.LoadXml(xmlText)
        xmlText = xmlDoc.DocumentElement.OuterXml

        Return xmlDoc.DocumentElement

    End Function


    ''' <summary>
    ''' The cache is keyed by the type's full name and filled on first use; the root name given on
    ''' that first call is kept for all later calls with the same type.
    ''' </summary>
    Private Shared xmlSerializers As Dictionary(Of String, Xml.Serialization.XmlSerializer) = New Dictionary(Of String, Xml.Serialization.XmlSerializer)
    ''' <summary>
    ''' Deserializes XmlElement to any fi2 object.
    ''' </summary>
    ''' <typeparam name="T">the fi2 object type</typeparam>
    ''' <param name="elem">the source XmlElement</param>
    ''' <param name="rootName">the root name thae is xml tag name</param>
    ''' <returns>deserialized fi2object of the give class</returns>
    Public Shared Function DeserializeFi2Element(Of T)(ByRef elem As Xml.XmlElement, ByVal rootName As String) As T
        Dim tr As IO.TextReader = Nothing

        ' The SetAttribute call just below changes the caller's element too, since it is not
        ' copied first.
        Try
            'fix xmlns if it has xmlns value to blank or null then it will fail
            elem.SetAttribute("xmlns", "")

            If xmlSerializers.ContainsKey(GetType(T).ToString) = False Then
                Dim root As Xml.Serialization.XmlRootAttribute
                root = New Xml.Serialization.XmlRootAttribute(rootName)

                Dim xs As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(T), root)
                xmlSerializers.Add(GetType(T).ToString, xs)
            End If
            Dim serializer As Xml.Serialization.XmlSerializer = xmlSerializers(GetType(T).ToString)
            tr = New IO.StringReader(elem.OuterXml)

            Return serializer.Deserialize(tr)
        Catch ex As Exception
            ' Any failure, such as XML that does not match T, is caught and gives Nothing rather
            ' than an exception.
            Return Nothing
        Finally
            If Not tr Is Nothing Then
                tr.Close()
            End If
        End Try
    End Function

    Private Shared Sub WriteDocumentElementAttributes(ByRef doc As Xml.XmlDocument, ByVal ns As String, ByVal schemaUrl As String)
        ' Every attribute on the root is dropped first, so only the three set below remain.
        doc.DocumentElement.Attributes.RemoveAll()

        ' A trailing slash is trimmed so the location joins with exactly one: ns "N/" and schema
        ' "S.xsd" give a schemaLocation of "N N/S.xsd".
        If ns.EndsWith("/") Then
            ns = ns.Substring(0, ns.Length - 1)
        End If

        doc.DocumentElement.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
        ' It is set under the XML Schema instance namespace URI, so it is written as
        ' xsi:schemaLocation.
        doc.DocumentElement.SetAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", ns & " " & ns & "/" & schemaUrl)
        doc.DocumentElement.SetAttribute("xmlns", ns)
    End Sub

    Public Shared Function GetFi2XmlVersion(ByVal filePath As String) As Utils.Fi2Version

        ' Throws for a missing file; otherwise it opens the file, reads the version from the
        ' stream and closes it even if reading throws.
        If Not IO.File.Exists(filePath) Then Throw New IO.FileNotFoundException("File not found", filePath)

        Dim fileStream As New IO.FileStream(filePath, IO.FileMode.Open)
        Try
            Return GetFi2XmlVersion(fileStream)
        Finally
            fileStream.Close()
        End Try

    End Function

    Public Shared Function GetFi2XmlVersion(ByVal inStream As IO.Stream) As Utils.Fi2Version
        Dim doc As Xml.XmlDocument = New Xml.XmlDocument

        doc.XmlResolver = Nothing
        doc.Load(inStream)

        If doc Is Nothing Then
            Return Utils.Fi2Version.Unknown
        End If

        If doc.DocumentElement Is Nothing Then
            Return Utils.Fi2Version.Unknown
        End If

        Dim nsManager As Xml.XmlNamespaceManager = Nothing
        Dim ns As String = Nothing

        ' A default xmlns on the root is bound to the prefix "ns", since XPath needs a prefix to
        ' match elements in a namespace; without one, plain names are used.
        If Not doc.DocumentElement.Attributes("xmlns") Is Nothing Then
            ns = doc.DocumentElement.Attributes("xmlns").Value
            nsManager = New Xml.XmlNamespaceManager(doc.NameTable)
            nsManager.AddNamespace("ns", ns)
        End If

        Dim node As Xml.XmlNode

        If Not nsManager Is Nothing Then
            node = doc.DocumentElement.SelectSingleNode("ns:fi2messageheader/ns:fi2version", nsManager)
        Else
            node = doc.DocumentElement.SelectSingleNode("fi2messageheader/fi2version")
        End If

        If Not node Is Nothing Then
            Dim nodeData As String = node.InnerText
            If Not (nodeData Is Nothing) And nodeData <> "" Then
                Dim versionNumber As Double
                ' The header text is parsed as an invariant-culture number and printed back, so
                ' "1.30" becomes "1.3" and "1.220" becomes "1.22" before matching; text that is
                ' not a number falls through to the attribute scan.
                If Double.TryParse(nodeData, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, versionNumber) Then
                    nodeData = versionNumber.ToString(Globalization.CultureInfo.InvariantCulture)
                    Return StringToFi2Version(nodeData)
                End If
            End If

        End If

        ' As a fallback, the first root attribute whose text contains an fi2 schema URL decides
        ' the version.
        For Each attrib As Xml.XmlAttribute In doc.DocumentElement.Attributes
            If Not attrib.InnerText Is Nothing Then
                If attrib.InnerText.ToLower.Contains("http://www.fi2.se/schemas/") Then
                    If attrib.InnerText.ToLower.Contains("http://www.fi2.se/schemas/1.22") Then
                        Return StringToFi2Version("1.22")
                    ElseIf attrib.InnerText.ToLower.Contains("http://www.fi2.se/schemas/1.31") Then
                        Return StringToFi2Version("1.31")
                    ElseIf attrib.InnerText.ToLower.Contains("http://www.fi2.se/schemas/1.3") Then
                        Return StringToFi2Version("1.3")
                    End If
                End If
            End If
        Next

        Return Utils.Fi2Version.Unknown

    End Function

    Public Shared Function SetElementValue(ByVal element As ElementBase, ByVal propertyName As String, ByVal value As Object, ByVal type As Utils.Fi2CustomAttributeType) As Boolean
        ' The class-level Fi2Serializable name becomes the element prefix, so "value" gives
        ' "fi2value", while a name already starting with "fi2" is used as it is; with no such
        ' attribute the prefix stays empty.
        Dim attribList = element.GetType.GetCustomAttributes(GetType(Fi2SerializableAttribute), False)
        Dim elementPrefiX As String = ""

        If attribList.Length > 0 Then
            If attribList(0).Name.Length > 0 Then
                If attribList(0).Name.StartsWith("fi2") Then
                    elementPrefiX = attribList(0).Name
                Else
                    elementPrefiX = "fi2" & attribList(0).Name
                End If
            End If
        End If


        ' The first property whose fi2 name matches, ignoring case, gets the value and ends the
        ' search with True; if none matches, the result is False.
        For Each p As System.Reflection.PropertyInfo In element.GetType.GetProperties

            Select Case type
                Case Utils.Fi2CustomAttributeType.Element
                    attribList = p.GetCustomAttributes(GetType(Fi2ContentAttribute), False)
                    If attribList.Length > 0 Then
                        ' Only an attribute of exactly Fi2ElementAttribute counts, and only the
                        ' first one found on the property.
                        If attribList(0).GetType Is GetType(Fi2ElementAttribute) Then

                            Dim attribute As Fi2ElementAttribute = CType(attribList(0), Fi2ElementAttribute)
                            ' For example, Value's Code property, marked Fi2Element("code"),
                            ' matches "fi2value_code".
                            Dim elementName As String = elementPrefiX & "_" & attribute.Name

                            If elementName.Equals(propertyName, StringComparison.OrdinalIgnoreCase) Then
                                ' The value is not converted, so a value of the wrong type makes
                                ' SetValue throw.
                                p.SetValue(element, value, Nothing)
                                Return True
                            End If
                        End If
                    End If
                Case Utils.Fi2CustomAttributeType.Attribute
                    attribList = p.GetCustomAttributes(GetType(Fi2GeneralAttribute), False)
                    If attribList.Length > 0 Then
                        If attribList(0).GetType Is GetType(Fi2AttributeAttribute) Then

                            Dim attribute As Fi2AttributeAttribute = CType(attribList(0), Fi2AttributeAttribute)

                            ' Attribute names are matched without any prefix, for example "unit"
                            ' on ValueValue.
                            If attribute.Name.Equals(propertyName, StringComparison.OrdinalIgnoreCase) Then
                                p.SetValue(element, value, Nothing)
                                Return True
                            End If
                        End If
                    End If
            End Select

        Next

        Return False

    End Function
End Class
