' Maps an XML list document onto List and its parts with XmlSerializer, for reading and writing.
' Every Load overload ends in the Uri overload, which does the deserialization; the others turn a
' path, or an id plus a folder or list type, into an absolute Uri. List items form a parent-linked
' tree: each ListitemCollection stamps its owner onto items as they are inserted, and the
' Validationlist setter points back to its List, so code can walk from any item up to the owning
' list. WriteXml builds an XmlDocument first so it can add a stylesheet instruction and schema
' location before saving.
Imports System.Xml
Imports System.Xml.Serialization
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.IO
Imports System.ComponentModel

''' <summary>
''' Klass för en fi2express lista. I version 1.22 av fi2express formatet kallas klasslista och värdelista för samma sak - 'lista'.
''' </summary>
<XmlRoot("document")> _
Public Class List

#Region " Variables "
    ''' <summary>
    ''' Held only in memory: ListId is excluded from serialization, and none of the Load overloads
    ''' set it.
    ''' </summary>
    Private mListId As String
#End Region

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal listId As String)
        Me.mListId = listId
    End Sub
#End Region

#Region " Shared Functions "
    ''' <summary>Hämtar tillhörande url för en referenslista OBS! BETA FUNKTION</summary>
    ''' <param name="li">Klasslistans listitem för vilken referenslistan skall hämtas.</param>
    ''' <param name="refListId">Referenslistans Id.</param>
    ''' <returns>Adressen till referenslistan.</returns>
    ''' <remarks>Denna funktion kommer förmodligen att kastas ut ur klasslistemodulen men kommer att ligga kvar tills planen för implementeringen för GUI klart.</remarks>
    Public Shared Function GetReferenceListUrl(ByVal li As Listitem, ByVal refListId As String) As String
        ' A null item gives Nothing; otherwise the item must sit, through its chain of Parent
        ' links, under a Validationlist whose OwnerList is set, or the walk or the lookup fails.
        If li Is Nothing Then Return Nothing
        ' Climbs one Parent per pass until the parent's exact type is Validationlist, treating
        ' every parent in between as a Listitem; an item nested two levels below the top climbs
        ' twice.
        While li.Parent.GetType IsNot GetType(Validationlist)
            li = CType(li.Parent, Listitem)
        End While
        With CType(li.Parent, Validationlist)
            ' Looks up the reference list by Id in the owning List; the keyed collection throws
            ' KeyNotFoundException when no reference list has that id, and Link is Nothing when
            ' none was given.
            Return .OwnerList.ReferenceLists.Item(refListId).Link
        End With
    End Function

    ''' <summary>Kontrollerar om en viss kod har definierats i en klass- eller värdelista.</summary>
    ''' <param name="code">Koden som skall kontrolleras mot listan.</param>
    ''' <param name="listId">Id:t på klasslista eller värdelista vars listitems koden skall kontrolleras gentemot.</param>
    ''' <param name="stringComparison">Enumeration som definierar de alternativ för stränghantering som behövs, t.ex. Match upper-/lowercase.</param>
    ''' <returns>True om koden hittades, false om den inte hittades.</returns>
    Public Shared Function CodeExistsInList(ByVal code As String, ByVal listId As String, Optional ByVal stringComparison As StringComparison = StringComparison.OrdinalIgnoreCase) As Boolean
        Dim li As Listitem
        Dim listitemFound As Boolean = False
        ' Resolves the id through the class-list cache, so the list is read from the configured
        ' class-list folder only on first use; value lists are not searched here.
        Dim loadedList As List = Classlist.Load(listId)
        ' Searches each top-level item and its subtree in turn and stops at the first hit; a list
        ' with no items gives False.
        For Each li In loadedList.Validationlist.Listitems
            listitemFound = SearchListitems(code, li, stringComparison)
            If listitemFound Then Exit For
        Next
        Return listitemFound
    End Function

    ''' <summary>Rekursiv funktion som kontrollerar om en viss kod finns bland listitems.</summary>
    ''' <param name="code">Koden som skall kontrolleras mot listan.</param>
    ''' <param name="li">Varje listitem.</param>
    ''' <param name="stringComparison">Enumeration som definierar de alternativ för stränghantering som behövs, t.ex. Match upper-/lowercase.</param>
    ''' <returns>True om koden hittades, false om den inte hittades.</returns>
    ''' <remarks>CodeExistsInList funktionen kallar denna funktion rekursivt.</remarks>
    Private Shared Function SearchListitems(ByVal code As String, ByRef li As Listitem, ByVal stringComparison As StringComparison) As Boolean
        ' An item is compared before its children, so the search runs in pre-order, in collection
        ' order.
        ' A group item has no value: only its children hold codes.
        If li.Value IsNot Nothing AndAlso li.Value.Equals(code, stringComparison) Then Return True
        Dim listitemFound As Boolean = False
        ' Children are searched depth first; the first match anywhere below returns True straight
        ' up through every recursive call.
        For Each childItem As Listitem In li.Listitems
            listitemFound = SearchListitems(code, childItem, stringComparison)
            If listitemFound = True Then Return listitemFound
        Next
        Return False
    End Function
#End Region

#Region " Properties "
    <XmlIgnore()> _
    Public Property ListId() As String
        Get
            Return Me.mListId
        End Get
        Set(ByVal value As String)
            Me.mListId = value
        End Set
    End Property
    ''' <summary>
    ''' Used only by WriteXml, which turns it into an xml-stylesheet processing instruction; it is
    ''' not part of the serialized document, so a loaded list has it as Nothing.
    ''' </summary>
    Private mStylesheetUrl As String
    <XmlIgnore()> _
    Public Property StylesheetUrl() As String
        Get
            Return Me.mStylesheetUrl
        End Get
        Set(ByVal value As String)
            mStylesheetUrl = value
        End Set
    End Property

    Private mMetadata As Metadata
    <XmlElement("metadata")> _
    Public Property Metadata() As Metadata
        Get
            Return mMetadata
        End Get
        Set(ByVal value As Metadata)
            mMetadata = value
        End Set
    End Property


    ''' <summary>
    ''' Created empty so a list built in code can add reference lists at once; serialized as one
    ''' fi2referencelist element wrapping one fi2referencelist_item per entry.
    ''' </summary>
    Private mReferenceLists As New ReferenceListCollection
    <XmlArray("fi2referencelist"), XmlArrayItem("fi2referencelist_item")> _
    Public Property ReferenceLists() As ReferenceListCollection
        Get
            Return mReferenceLists
        End Get
        Set(ByVal value As ReferenceListCollection)
            mReferenceLists = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as a Validationlist already owned by this list, so a list built in code can be walked
    ''' up from its items without calling the setter.
    ''' </summary>
    Private mValidationlist As Validationlist = New Validationlist(Me)
    <XmlElement("validationlist")> _
    Public Property Validationlist() As Validationlist
        Get
            Return Me.mValidationlist
        End Get
        Set(ByVal value As Validationlist)
            Me.mValidationlist = value
            ' Keeps the back link GetReferenceListUrl follows from an item to this List; any
            ' Validationlist assigned here, by a caller or by the serializer, is re-pointed at
            ' this List.
            Me.mValidationlist.OwnerList = Me
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Always returns True; a failure in serializing, loading or writing surfaces as an exception
    ''' instead.
    ''' </summary>
    Public Function WriteXml(ByVal filename As String) As Boolean
        Dim xs As XmlSerializer
        xs = New XmlSerializer(GetType(List))
        Dim ms As New MemoryStream
        ' Serializes into memory and reloads as an XmlDocument so nodes can be added that the
        ' serializer has no attribute for; the stream must be rewound to 0 before Load, or it
        ' would read from the end.
        xs.Serialize(ms, Me)
        ms.Position = 0
        Dim xd As New XmlDocument
        xd.Load(ms)
        ' The stylesheet instruction is inserted just before the root element; none is written
        ' when the URL is Nothing.
        If Me.mStylesheetUrl IsNot Nothing Then
            Dim xp As XmlProcessingInstruction = xd.CreateProcessingInstruction("xml-stylesheet", "type='text/xsl' href='" & Me.mStylesheetUrl & "'")
            xd.InsertBefore(xp, xd.DocumentElement)
        End If
        ' Adds the schema location in the XML Schema instance namespace unless the root already
        ' carries an attribute of that name.
        If xd.DocumentElement.Attributes("noNamespaceSchemaLocation") Is Nothing Then
            Dim xa As XmlAttribute = xd.CreateAttribute("noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            xa.Value = "http://www.fi2.se/schemas/1.22/fi2validationlist_002.xsd"
            xd.DocumentElement.Attributes.Append(xa)
        End If

        ' UTF-8 with indentation; the document is saved through an XmlWriter so these settings
        ' apply to the file.
        Dim xws As XmlWriterSettings = New XmlWriterSettings
        xws.Encoding = System.Text.Encoding.UTF8
        xws.Indent = True
        ' FileMode.Create replaces an existing file of that name, once the document is built.
        Using fs As New FileStream(filename, FileMode.Create)
            Dim xw As XmlWriter = XmlWriter.Create(fs, xws)
            xd.Save(xw)
        End Using

        Return True
    End Function
#End Region

#Region " Shared Functions "
    Public Shared Function Load(ByVal listpath As String) As List
        ' A string that is not an absolute well-formed URI is treated as a local path: building a
        ' FileInfo from it only checks that the path is acceptable, and a rejected path becomes an
        ' ArgumentException.
        If Not Uri.IsWellFormedUriString(listpath, UriKind.Absolute) Then
            Try
                Dim listFile As New FileInfo(listpath)
            Catch ex As Exception
                Throw New ArgumentException("Adressen till klass-/värdelistan är inte en giltig uri", ex)
            End Try
        End If
        ' A local path such as C:\lists\a.xml parses as a file Uri here; a relative path throws
        ' UriFormatException.
        Dim listuri As New Uri(listpath)
        Return Load(listuri)
    End Function
    ''' <summary>
    ''' Picks the folder from the project settings by list type and defers to the folder overload; a
    ''' type outside the two cases leaves the folder empty, which becomes "/" there and is rejected
    ''' with ArgumentException.
    ''' </summary>
    Protected Shared Function Load(ByVal listId As String, ByVal type As ListType) As List
        Dim folderAddress As String = ""
        Select Case type
            Case ListType.Classlist : folderAddress = My.Settings.ClasslistAddress
            Case ListType.Valuelist : folderAddress = My.Settings.ValuelistAddress
        End Select
        Return Load(listId, folderAddress)
    End Function
    Public Shared Function Load(ByVal listId As String, ByVal folderAddress As String) As List
        ' The folder must end in a slash because resolving a relative name against a Uri replaces
        ' its last segment: folder .../lists with a.xml would give .../a.xml, while .../lists/
        ' gives .../lists/a.xml.
        If folderAddress IsNot Nothing AndAlso Not folderAddress.TrimEnd.EndsWith("/"c) Then folderAddress &= "/"
        ' A Nothing folder skips the slash step and fails here, as does any relative or malformed
        ' address.
        If Not Uri.IsWellFormedUriString(folderAddress, UriKind.Absolute) Then
            Throw New ArgumentException("Parametern 'FolderAddress' är inte en giltig uri")
        End If
        Dim folderuri As New Uri(folderAddress)
        Dim listfilename As String = listId
        ' The extension is added only when missing, compared without case: id abc becomes abc.xml,
        ' while ABC.XML stays as it is.
        If Not listId.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
            listfilename &= ".xml"
        End If
        Dim listuri As New Uri(folderuri, listfilename)
        Return Load(listuri)
    End Function

    ''' <summary>
    ''' XmlTextReader opens the absolute URI itself, so the same code reads from a file Uri or a web
    ''' address; DTD declarations are skipped rather than processed, and the reader is disposed once
    ''' the result has been produced.
    ''' </summary>
    Public Shared Function Load(ByVal listUri As Uri) As List
        Dim xs As New XmlSerializer(GetType(List))
        Using reader As New XmlTextReader(listUri.AbsoluteUri)
            reader.DtdProcessing = DtdProcessing.Ignore
            Return CType(xs.Deserialize(reader), List)
        End Using
    End Function
#End Region

End Class

''' <summary>
''' Every value, the date included, is kept as plain text, so no format is checked or converted on
''' load or save.
''' </summary>
Public Class Metadata

    Private mIdentity As String
    <XmlElement("identity")> _
    Public Property Identity() As String
        Get
            Return mIdentity
        End Get
        Set(ByVal value As String)
            mIdentity = value
        End Set
    End Property

    Private mDescription As String
    <XmlElement("description")> _
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    Private mVersion As String
    <XmlElement("version")> _
    Public Property Version() As String
        Get
            Return mVersion
        End Get
        Set(ByVal value As String)
            mVersion = value
        End Set
    End Property

    Private mDate As String
    <XmlElement("date")> _
    Public Property [Date]() As String
        Get
            Return mDate
        End Get
        Set(ByVal value As String)
            mDate = value
        End Set
    End Property

    Private mAuthor As Author
    <XmlElement("author")> _
    Public Property Author() As Author
        Get
            ' Creates an empty Author on first read so callers can set Name or Company without a
            ' null check; ShouldSerializeAuthor then keeps such an empty author out of the XML.
            If mAuthor Is Nothing Then mAuthor = New Author
            Return mAuthor
        End Get
        Set(ByVal value As Author)
            mAuthor = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer calls a ShouldSerialize method named after a property to decide whether to
    ''' write it; the author element is written only when Name or Company is set.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeAuthor() As Boolean
        If mAuthor Is Nothing Then Return False
        If mAuthor.Company Is Nothing And mAuthor.Name Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Each string is written as its own reference element, in list order.
    ''' </summary>
    Private mReferences As New System.Collections.Generic.List(Of String)
    <XmlElement("reference", GetType(String), DataType:="string")> _
    Public Property References() As System.Collections.Generic.List(Of String)
        Get
            Return mReferences
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of String))
            mReferences = value
        End Set
    End Property

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Always creates an Author, even when both name and company are Nothing; such an empty author
    ''' is still left out on save.
    ''' </summary>
    Public Sub New(ByVal identity As String, ByVal description As String, ByVal version As String, ByVal [date] As String, ByVal authorName As String, ByVal authorCompany As String)
        Me.mIdentity = identity
        Me.mDescription = description
        Me.mVersion = version
        Me.mDate = [date]
        Me.mAuthor = New Author(authorName, authorCompany)
    End Sub

End Class

''' <summary>
''' One node of the item tree; an item with no Value acts as a grouping node, which FlattenList
''' skips unless asked and which is keyed by its Guid in its collection.
''' </summary>
Public Class Listitem
#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal value As String)
        Me.New(value, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String)
        Me.New(value, description, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal datatype As String)
        Me.New(value, description, datatype, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal datatype As String, ByVal definition As String)
        Me.mValue = value
        Me.mDescription = description
        Me.mDatatype = datatype
        ' Definition always gets one entry here, Nothing when no definition was passed, so an item
        ' built with one to three arguments has a Definition count of 1.
        Me.mDefinition.Add(definition)
    End Sub
#End Region

#Region " Variables "
    ''' <summary>
    ''' A new Guid per instance and not serialized, so it differs after every load; it stands in as
    ''' the collection key for items without a value.
    ''' </summary>
    Private mGuid As System.Guid = System.Guid.NewGuid()
    Private mValue As String
    Private mDescription As String
    Private mDatatype As String
    Private mDefinition As New List(Of String)
    Private mListitems As New ListitemCollection(Me)
    Private mReferences As New ReferenceCollection
    ''' <summary>
    ''' Set by the owning ListitemCollection on insert: the Validationlist for top-level items, the
    ''' parent Listitem for nested ones, or Nothing for a collection built without an owner.
    ''' </summary>
    Private mParent As Object = Nothing
#End Region

#Region " Properties "
    <XmlIgnore()> Public Property Parent() As Object
        Get
            Return Me.mParent
        End Get
        Set(ByVal value As Object)
            Me.mParent = value
        End Set
    End Property
    <XmlIgnore()> Public Property Guid() As Guid
        Get
            Return Me.mGuid
        End Get
        Set(ByVal value As Guid)
            Me.mGuid = value
        End Set
    End Property
    ''' <summary>
    ''' With IsNullable False a Nothing value writes no item-value element at all.
    ''' </summary>
    <XmlElement("item-value", IsNullable:=False)> _
    Public Property Value() As String
        Get
            Return Me.mValue
        End Get
        Set(ByVal value As String)
            Me.mValue = value
        End Set
    End Property
    <XmlElement("item-description", IsNullable:=False)> _
    Public Property Description() As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property
    <XmlElement("item-datatype")> _
    Public Property Datatype() As String
        Get
            Return Me.mDatatype
        End Get
        Set(ByVal value As String)
            Me.mDatatype = value
        End Set
    End Property
    <XmlElement("item-definition")> _
    Public Property Definition() As Collections.Generic.List(Of String)
        Get
            Return Me.mDefinition
        End Get
        Set(ByVal value As Collections.Generic.List(Of String))
            Me.mDefinition = value
        End Set
    End Property
    <XmlArray("item-referencelist"), XmlArrayItem("item-referenceitem")> _
    Public Property References() As ReferenceCollection
        Get
            Return Me.mReferences
        End Get
        Set(ByVal value As ReferenceCollection)
            Me.mReferences = value
        End Set
    End Property
    ''' <summary>
    ''' Each child is written as a repeated list-item element directly inside this item's element,
    ''' with no wrapping element.
    ''' </summary>
    <XmlElement("list-item")> _
    Public Property Listitems() As ListitemCollection
        Get
            Return Me.mListitems
        End Get
        Set(ByVal value As ListitemCollection)
            Me.mListitems = value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>Gör en platt lista av underelementen till ett listitem. Grupperingar är inte med i den plattat listan.</summary>
    ''' <param name="node">Listitem.</param>
    ''' <returns>Plattatad lista av underelement till listitem.</returns>
    Public Function FlattenList(ByVal node As Listitem) As IEnumerable
        Return FlattenList(node, False)
    End Function
    ''' <summary>Gör en platt lista av underelementen till ett listitem.</summary>
    ''' <param name="node">Listitem.</param>
    ''' <param name="includeGroupnodes">Om inte grupperingar är med sätts denna egenskap till False.</param>
    ''' <returns>Plattatad lista av underelement till listitem.</returns>
    Public Function FlattenList(ByVal node As Listitem, ByVal includeGroupnodes As Boolean) As IEnumerable
        ' Works on node, not on the instance it is called on, and never includes node itself; each
        ' item comes before its children. Items with a null or empty Value are left out unless
        ' includeGroupnodes is True, but their children are still visited. Example: node with
        ' children G (no value) holding B, then C, gives B, C; with group nodes G, B, C.
        Dim returnList As New List(Of Listitem)
        For Each li As Listitem In node.Listitems
            If includeGroupnodes Then
                returnList.Add(li)
            ElseIf Not String.IsNullOrEmpty(li.Value) Then
                returnList.Add(li)
            End If
            For Each l As Listitem In li.FlattenList(li, includeGroupnodes)
                returnList.Add(l)
            Next
        Next
        Return returnList
    End Function
#End Region
End Class

''' <summary>
''' Keyed by item value so items can be found by code; the key is taken once at insert, so changing
''' an item's Value afterwards leaves it under its old key.
''' </summary>
Public Class ListitemCollection
    Inherits KeyedCollection(Of String, Listitem)

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal parent As Object)
        mParent = parent
    End Sub
#End Region

#Region " Variables "
    ''' <summary>
    ''' The owner stamped onto every inserted item as its Parent.
    ''' </summary>
    Private mParent As Object = Nothing
#End Region

#Region " Methods "
    Protected Overrides Function GetKeyForItem(ByVal item As Listitem) As String
        ' Items without a value are keyed by their Guid string, so several group items can share
        ' one collection; two items with the same non-empty value in one collection make the add
        ' throw ArgumentException.
        If String.IsNullOrEmpty(item.Value) Then
            Return item.Guid.ToString
        Else
            Return item.Value
        End If
    End Function

    ''' <summary>
    ''' Add and Insert both pass through here, so no item enters without its Parent set; an item
    ''' added to a second collection takes that collection's owner as Parent.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, newItem As Listitem)
        'To set the parent property
        newItem.Parent = mParent
        MyBase.InsertItem(index, newItem)
    End Sub

    Public Function Add(ByVal value As String, Optional ByVal description As String = Nothing, Optional ByVal definition As String = Nothing) As Listitem
        ' Datatype is always Nothing for items made here, and Definition holds one entry, Nothing
        ' when no definition is given.
        Dim li As New Listitem(value, description, Nothing, definition)
        MyBase.Add(li)
        Return li
    End Function

    Public Function Count() As Integer
        Return MyBase.Count
    End Function
#End Region

End Class

''' <summary>
''' Metadata leaves out the author element only when both Name and Company are Nothing.
''' </summary>
Public Class Author
    Private mName As String
    <XmlElement("name")> _
    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property

    Private mCompany As String
    <XmlElement("company")> _
    Public Property Company() As String
        Get
            Return Me.mCompany
        End Get
        Set(ByVal value As String)
            Me.mCompany = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal company As String)
        Me.mName = name
        Me.mCompany = company
    End Sub
End Class

Public Class Reference
    Private mValue As String
    <XmlElement("item-referencevalue")> _
    Public Property Value() As String
        Get
            Return Me.mValue
        End Get
        Set(ByVal value As String)
            Me.mValue = value
        End Set
    End Property

    Private mId As String
    <XmlElement("fi2reference_id")> _
    Public Property Id() As String
        Get
            Return Me.mId
        End Get
        Set(ByVal value As String)
            Me.mId = value
        End Set
    End Property
    Friend Sub New()
    End Sub
    Public Sub New(ByVal id As String, ByVal value As String)
        Me.mId = id
        Me.mValue = value
    End Sub
End Class
Public Class ReferenceCollection
    Inherits KeyedCollection(Of String, Reference)

    ''' <summary>
    ''' Keyed by Id, so one item holds at most one reference per id; a duplicate id throws
    ''' ArgumentException on add, and a reference with Nothing Id is stored but cannot be found by
    ''' key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As Reference) As String
        Return item.Id
    End Function

    Public Function Add(ByVal id As String, ByVal value As String) As Reference
        Dim refi As New Reference(id, value)
        MyBase.Add(refi)
        Return refi
    End Function

    Public Function Count() As Integer
        Return MyBase.Count
    End Function
End Class
