' Holds the validation part of a list: its own values, descriptions and definition, plus the
' top-level tree of list items. Its item collection is created with this object as owner, so each
' top-level item gets this Validationlist as Parent, while OwnerList links back to the List;
' together these let List.GetReferenceListUrl walk from any item up to the reference lists.
' FlattenList turns the whole tree into one ordered sequence, by the same rules as
' Listitem.FlattenList applied to each top-level item.
Imports System.Xml
Imports System.Xml.Serialization
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class Validationlist
#Region " Variables "
    ''' <summary>
    ''' Value and Description are lists so each can hold several repeated elements; the value and
    ''' description constructors start each with exactly one entry.
    ''' </summary>
    Private mValue As New System.Collections.Generic.List(Of String)
    Private mDescription As New System.Collections.Generic.List(Of String)
    Private mDefinition As String
    Private mListitems As New ListitemCollection(Me)
    Private mList As List = Nothing
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Version 1.22 API
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Version 1.22 API
    ''' </summary>
    Public Sub New(ByRef ownerList As List)
        ' Used by List for its default validation list, so OwnerList is set from the start.
        Me.mList = ownerList
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String)
        Me.New(value, description, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal definition As String)
        ' OwnerList stays Nothing with these constructors until the object is assigned through
        ' List.Validationlist, which sets it.
        Me.mValue.Add(value)
        Me.mDescription.Add(description)
        Me.mDefinition = definition
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Not serialized; set by List's constructor or its Validationlist setter, and read by
    ''' GetReferenceListUrl.
    ''' </summary>
    <XmlIgnore()> _
    Public Property OwnerList() As List
        Get
            Return Me.mList
        End Get
        Set(ByVal value As List)
            Me.mList = value
        End Set
    End Property

    <XmlElement("list-value")> _
    Public Property Value() As System.Collections.Generic.List(Of String)
        Get
            Return Me.mValue
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of String))
            Me.mValue = value
        End Set
    End Property

    <XmlElement("list-description")> _
    Public Property Description() As Collections.Generic.List(Of String)
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As Collections.Generic.List(Of String))
            Me.mDescription = value
        End Set
    End Property

    <XmlElement("list-definition")> _
    Public Property Definition() As String
        Get
            Return Me.mDefinition
        End Get
        Set(ByVal value As String)
            Me.mDefinition = value
        End Set
    End Property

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
    ''' <summary>Gör en platt lista av underelementen till validationelementet. Grupperingar är inte med i den plattat listan.</summary>
    ''' <returns>Plattatad lista av underelement till validationelement.</returns>
    Public Function FlattenList() As IEnumerable
        Return Me.FlattenList(False)
    End Function

    ''' <summary>Gör en platt lista på alla underelement cill validationelementet.</summary>
    ''' <param name="includeGroupnodes">Om inte grupperingar är med sätts denna egenskap till False.</param>
    ''' <returns>Plattatad lista av underelement till validationelement.</returns>
    Public Function FlattenList(ByVal includeGroupnodes As Boolean) As IEnumerable
        ' Top-level items are handled here and their subtrees by Listitem.FlattenList, each item
        ' before its children. Example: top-level A (value 1) and G (no value) holding B give A,
        ' B, or A, G, B with group nodes.
        Dim returnList As New List(Of Listitem)
        For Each li As Listitem In Listitems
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
