' Base class for serializable messages. It validates the license on construction and on load,
' writes the concrete subclass through XmlSerializer with the declared namespace prefixes, then
' reopens the output as an XmlDocument to add a generator comment and an optional stylesheet
' instruction. Loading reads the document's version, upgrades older XML into memory before
' deserializing, and flags the result as upgraded. A process-wide shared log buffers text in
' memory between BeginLog and EndLog. ValidationEventHandler writes schema messages into it, so
' that output reaches the log only while a log is open.
Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization

Imports System.IO

Imports System.Linq

<LicenseProvider(GetType(IBLicenseProvider))> _
Public MustInherit Class Messagebase

#Region "Fields"

    Private mUpgraded As Boolean = False
    ''' <summary>
    ''' Starts non-null, so a new message always has a header object to fill in.
    ''' </summary>
    Private mMessageHeader As Messageheader = New Messageheader()

    Private mSchemaLocation As String

    ''' <summary>
    ''' Created in the parameterless constructor, which every constructor and XmlSerializer run
    ''' first, so the SchemaLocation setter can rely on it being present.
    ''' </summary>
    Private mNamespaces As Fi2NamespaceCollection

    Public Shared ReadOnly TargetNamespace As String = "http://www.fi2.se/schemas/1.3"
    Public Shared ReadOnly XsiNamespace As String = "http://www.w3.org/2001/XMLSchema-instance"

    Private mTargetNamespace As String = TargetNamespace
    Private mXsiNamespace As String = XsiNamespace

    Private mStylesheetUrl As String

#End Region

#Region "Properties"

    <XmlElement("fi2messageheader")> _
    Public Property Messageheader() As Messageheader
        Get
            Return mMessageHeader
        End Get
        Set(ByVal value As Messageheader)
            mMessageHeader = value
        End Set
    End Property

    ''' <summary>
    ''' Denna flagga sätts om meddelandet har uppdaterats vid läsning
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public Property Upgraded() As Boolean
        Get
            Return mUpgraded
        End Get
        Set(ByVal value As Boolean)
            mUpgraded = value
        End Set
    End Property

    <XmlAttribute("schemaLocation", Namespace:="http://www.w3.org/2001/XMLSchema-instance")> _
    Public Property SchemaLocation() As String
        Get
            Return mSchemaLocation
        End Get
        Set(ByVal value As String)
            ' Deserialization also sets this property, so the xsi prefix gets registered without
            ' duplication when the message is saved again; the check avoids the ArgumentException
            ' a repeated prefix would raise.
            If Not (mNamespaces.Contains("xsi")) Then
                mNamespaces.Add("xsi", mXsiNamespace)
            End If
            mSchemaLocation = value
        End Set
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Namespaces() As Fi2NamespaceCollection
        Get
            Return mNamespaces
        End Get
    End Property

    <XmlIgnore()> _
    Public Property StylesheetUrl() As String
        Get
            Return mStylesheetUrl
        End Get
        Set(ByVal value As String)
            mStylesheetUrl = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        ' Throws a LicenseException when the license cannot be read, so no message, including one
        ' being deserialized, can be created without it.
        IBLicenseProvider.ValidateLicens()
        mNamespaces = New Fi2NamespaceCollection
    End Sub

    Public Sub New(ByVal schemaLocation As String)
        Me.New()
        mSchemaLocation = schemaLocation
        ' The fresh empty collection from Me.New() guarantees that this first xsi entry cannot
        ' collide with an existing one.
        mNamespaces.Add("xsi", mXsiNamespace)
    End Sub

#End Region

#Region "Methods"

    Public Sub Save(ByVal filename As String)
        Me.Save(filename, False)
    End Sub

    ''' <summary>
    ''' With enableLog, the saved file is validated afterwards and the report goes beside it, e.g.
    ''' C:\out\msg.xml gives C:\out\msg.log.
    ''' </summary>
    Public Sub Save(ByVal filename As String, ByVal enableLog As Boolean)
        SerializeMessage(filename, mStylesheetUrl, enableLog)
    End Sub

    Public Sub Save(ByVal outStream As Stream)
        SerializeMessage(outStream, mStylesheetUrl)
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than throwing when the file does not exist; the stream is closed even
    ''' if loading fails.
    ''' </summary>
    Public Shared Function Load(ByVal filename As String, ByVal objectType As System.Type) As Messagebase
        Dim messageb As Messagebase = Nothing

        If File.Exists(filename) Then
            Dim stream As FileStream = New FileStream(filename, FileMode.Open)
            Try
                messageb = Load(stream, objectType)
            Finally
                stream.Close()
            End Try
        End If
        Return messageb
    End Function

    ''' <summary>
    ''' inStream must be seekable, because the version probe reads from it and is then undone by
    ''' rewinding to the start.
    ''' </summary>
    Public Shared Function Load(inStream As Stream, objectType As System.Type) As Messagebase
        IBLicenseProvider.ValidateLicens()

        Dim memStream As MemoryStream = Nothing
        Dim xmlVersion As Utils.Fi2Version = Utils.GetFi2XmlVersion(inStream)
        inStream.Seek(0, SeekOrigin.Begin)
        ' Older documents are upgraded into a memory stream and deserialized from there, leaving
        ' the caller's stream untouched.
        If xmlVersion < Utils.CurrentFi2XmlVersion Then
            memStream = New MemoryStream
            Utils.UpgradeFi2Xml(inStream, memStream)
            memStream.Seek(0, SeekOrigin.Begin)
        End If

        Dim messageb As Messagebase = Nothing
        If Not (memStream Is Nothing) Then
            messageb = DeserializeMessage(memStream, objectType)
            ' Marks the message as upgraded, so a caller can tell its content differs from the
            ' file it came from.
            messageb.Upgraded = True
        Else
            messageb = DeserializeMessage(inStream, objectType)
        End If
        Return messageb
    End Function

    Private Sub SerializeMessage(ByVal filename As String, Optional ByVal stylesheet As String = Nothing, Optional ByVal enableLog As Boolean = False)
        ' FileMode.Create overwrites any existing file, and the file is closed before validation
        ' so the validator reads the complete output.
        Dim fileS As FileStream = New FileStream(filename, FileMode.Create)
        Try
            SerializeMessage(fileS, stylesheet)
        Finally
            fileS.Close()
        End Try
        If enableLog Then
            Dim filei As FileInfo = New FileInfo(filename)
            Dim logfilename As String = Path.ChangeExtension(filei.FullName, ".log")
            Validator.ValidateFile(filename, logfilename)
        End If
    End Sub

    ''' <summary>
    ''' Serializing first to memory lets the output be reloaded as an XmlDocument, because
    ''' XmlSerializer gives no way to insert nodes ahead of the root element.
    ''' </summary>
    Private Sub SerializeMessage(ByRef outStream As Stream, Optional ByVal stylesheet As String = Nothing)
        Dim xmlStream As MemoryStream = New MemoryStream
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(Me.GetType)
        ' Passing the declared prefixes makes the serializer emit them, e.g. xsi on the root,
        ' instead of generating its own.
        Dim namespaces As XmlSerializerNamespaces = New XmlSerializerNamespaces(mNamespaces.ToArray)
        xmlSerializer.Serialize(xmlStream, Me, namespaces)
        xmlStream.Position = 0
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(xmlStream)

        ' Lägg in Fi2Express version och licens före root-elementet
        Dim commentGen As XmlComment

        Dim currentversion As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Dim fi2Version As String = String.Join(".", New String() {CStr(currentversion.Major), CStr(currentversion.Minor), CStr(currentversion.Build)})

        ' Every save rereads and decrypts the license file, and the customer name from it goes
        ' into the comment.
        Dim lic As IBLicense = IBLicenseProvider.GetLicense
        If lic Is Nothing Then
            commentGen = xmlDoc.CreateComment("Created using Fi2Express v. " & fi2Version & " © fi2 Förvaltningsinformation 2013 (UNLICENSED)")
        Else
            commentGen = xmlDoc.CreateComment("Created using Fi2Express v. " & fi2Version & " © fi2 Förvaltningsinformation 2013 (Licensed to " & lic.Customer & ")")
        End If
        xmlDoc.InsertBefore(commentGen, xmlDoc.DocumentElement)

        ' Lägg in en formatmall om sådan finns
        If Not (stylesheet Is Nothing) Then
            Dim procInstr As XmlProcessingInstruction = xmlDoc.CreateProcessingInstruction("xml-stylesheet", "type='text/xsl' href='" + stylesheet + "'")
            ' Inserted before the comment, so the output order is the stylesheet instruction, then
            ' the comment, then the root element.
            xmlDoc.InsertBefore(procInstr, commentGen)
        End If

        xmlDoc.Save(outStream)
    End Sub

#Region "Logging"

    ''' <summary>
    ''' Shared state, so there is a single log per process that all messages write into.
    ''' </summary>
    Private Shared logPath As String = Nothing
    Private Shared logCount As Integer = 0
    Private Shared memStream As MemoryStream
    Private Shared logWriter As StreamWriter

    Public Shared Sub BeginLog(ByVal path As String)
        ' Closing any open log first flushes its buffered text to its own path before the state is
        ' reset.
        EndLog()
        logCount = 0
        memStream = New MemoryStream
        logWriter = New StreamWriter(memStream)
        logWriter.AutoFlush = True
        logPath = path
    End Sub

    ''' <summary>
    ''' Does nothing until BeginLog has run; a Nothing txt throws on Length, and that exception is
    ''' swallowed, so nothing is written.
    ''' </summary>
    Public Shared Sub LogWrite(ByVal txt As String)
        Try
            If Not (logWriter Is Nothing) Then
                ' Counts characters passed in; the line terminator added by WriteLine is not
                ' included.
                logCount += txt.Length
                logWriter.Write(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub LogWriteLine(ByVal txt As String)
        Try
            If Not (logWriter Is Nothing) Then
                logCount += txt.Length
                logWriter.WriteLine(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub EndLog()
        Try
            If Not (logWriter Is Nothing) Then
                ' Only a non-empty buffer creates or overwrites the file at logPath, so an empty
                ' log leaves no file behind.
                If memStream.Position > 0 Then
                    Using writer As StreamWriter = New StreamWriter(logPath, False)
                        memStream.Seek(0, SeekOrigin.Begin)
                        Using reader As StreamReader = New StreamReader(memStream)
                            Dim fileContents As String = reader.ReadToEnd()
                            writer.Write(fileContents)
                        End Using
                    End Using
                End If      ' Om loggdata finns
                Try
                    logWriter.Close()
                Catch ex As Exception
                End Try
                Try
                    memStream.Close()
                Catch ex As Exception
                End Try
                ' Clearing the writer returns LogWrite and LogWriteLine to their no-op state; any
                ' failure during the flush is swallowed.
                logWriter = Nothing
            End If      ' Om logWriter < > Nothing
        Catch ex As Exception
        End Try     ' Catch av hela innehållet
        logPath = Nothing
    End Sub

    ''' <summary>
    ''' Assumes e.Exception is an XmlSchemaValidationException with a SourceObject; a validation
    ''' message that lacks one makes the cast or GetType call throw.
    ''' </summary>
    Public Shared Sub ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        Dim path As String = ""
        Dim schValEx As System.Xml.Schema.XmlSchemaValidationException = DirectCast(e.Exception, System.Xml.Schema.XmlSchemaValidationException)
        ' The type test is exact, so a subclass of XmlAttribute or XmlElement matches neither
        ' branch and the path stays empty.
        If schValEx.SourceObject.GetType Is GetType(System.Xml.XmlAttribute) Then
            Dim elemt As System.Xml.XmlElement = DirectCast(schValEx.SourceObject, XmlAttribute).OwnerElement
            path = elemt.Name
            If elemt.Attributes.Count > 0 Then
                path = path + " ("
                For Each xmlAttr As XmlAttribute In elemt.Attributes
                    ' Lists every attribute of the owner element, e.g. element item with a="1" and
                    ' b="2" gives item (a="1", b="2").
                    path = path + xmlAttr.OuterXml + ", "
                Next
                If path.EndsWith(", ") Then
                    path = path.Substring(0, path.Length - 2)
                End If
                path = path + ")"
            End If
        ElseIf schValEx.SourceObject.GetType Is GetType(System.Xml.XmlElement) Then
            ' Names the element by its parent, with the parent's attributes, plus a slash, e.g.
            ' parent/child.
            Dim elemt As XmlElement = DirectCast(schValEx.SourceObject, XmlElement)
            ' .ParentNode.Attributes ger ner till XmlDocument
            If Not (elemt.ParentNode Is Nothing) Then
                path = elemt.ParentNode.Name
                If Not (elemt.ParentNode.Attributes Is Nothing) Then
                    If elemt.ParentNode.Attributes.Count > 0 Then
                        path = path + " ("
                        For Each xmlAttr As XmlAttribute In elemt.ParentNode.Attributes
                            path = path + xmlAttr.OuterXml + ", "
                        Next
                        If path.EndsWith(", ") Then
                            path = path.Substring(0, path.Length - 2)
                        End If
                        path = path + ")"
                    End If
                    path = path + "/"
                End If
            End If
            path = path + elemt.Name
        End If

        ' The console gets only the message, while the log line also carries the computed path.
        Select Case e.Severity
            Case System.Xml.Schema.XmlSeverityType.[Error]
                Console.WriteLine("Error: {0}", e.Message)
                LogWriteLine(String.Format("Error: {0} - {1}", path, e.Message))
            Case System.Xml.Schema.XmlSeverityType.Warning
                Console.WriteLine("Warning {0}", e.Message)
                LogWriteLine(String.Format("Warning: {0} - {1}", path, e.Message))
        End Select
    End Sub

#End Region

    Friend Shared Function DeserializeMessage(filename As String, objectType As System.Type) As Messagebase
        Dim stream As FileStream = New FileStream(filename, FileMode.Open)
        Try
            Return DeserializeMessage(stream, objectType)
        Finally
            stream.Close()
        End Try
    End Function

    Friend Shared Function DeserializeMessage(inStream As Stream, objectType As System.Type) As Messagebase
        ' The empty string makes the default namespace empty, so the root element's namespace
        ' comes from objectType's own XML attributes.
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(objectType, "")

        Dim tr As XmlTextReader = New XmlTextReader(inStream)
        ' A Nothing resolver stops the reader from fetching external DTDs or entities while
        ' parsing.
        tr.XmlResolver = Nothing

        ' Create an XmlDeserializationEvents object to handle various events.
        Dim events As XmlDeserializationEvents = New XmlDeserializationEvents()
        events.OnUnknownElement = New XmlElementEventHandler(AddressOf UnknownElement)
        events.OnUnknownAttribute = New XmlAttributeEventHandler(AddressOf UnknownAttribute)
        events.OnUnreferencedObject = New UnreferencedObjectEventHandler(AddressOf UnreferencedObject)

        ' Use the Deserialize method to restore the object's state.
        Return DirectCast(xmlSerializer.Deserialize(tr, events), Messagebase)
    End Function

    ''' <summary>
    ''' These empty handlers make deserialization skip unknown elements, unknown attributes and
    ''' unreferenced objects without any error.
    ''' </summary>
    Public Shared Sub UnknownElement(ByVal o As Object, ByVal e As XmlElementEventArgs)
    End Sub

    Public Shared Sub UnknownAttribute(ByVal o As Object, ByVal e As XmlAttributeEventArgs)
    End Sub

    Public Shared Sub UnreferencedObject(ByVal o As Object, ByVal e As UnreferencedObjectEventArgs)
    End Sub
#End Region

End Class
