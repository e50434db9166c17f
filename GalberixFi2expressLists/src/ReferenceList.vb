' Describes the reference lists a List names, each with an id, a name and an optional link, and
' keeps them in a collection keyed by id. List.GetReferenceListUrl looks an entry up here by id
' and returns its Link. A Nothing link is not written on save.
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Public Class ReferenceList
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

    Private mName As String
    <XmlElement("fi2reference_name")> _
    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property


    Private mLink As String
    ''' <summary>Fi2express Viewer version 2.0 API - Not a part of the list definition</summary>
    <XmlElement("fi2reference_link")> _
            Public Property Link() As String
        Get
            Return Me.mLink
        End Get
        Set(ByVal value As String)
            Me.mLink = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>Added for link info</summary>
    Public Sub New(ByVal id As String, ByVal name As String)
        Me.New(id, name, Nothing)
    End Sub

    Public Sub New(ByVal id As String, ByVal name As String, ByVal link As String)
        Me.mId = id
        Me.mName = name
        Me.mLink = link
    End Sub
End Class

Public Class ReferenceListCollection
    Inherits KeyedCollection(Of String, ReferenceList)

    ''' <summary>
    ''' A duplicate id makes Add throw ArgumentException, and Item with an unknown id throws
    ''' KeyNotFoundException, which GetReferenceListUrl passes on to its caller.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As ReferenceList) As String
        Return item.Id
    End Function

    Public Function Add(ByVal id As String, ByVal name As String) As ReferenceList
        Return Add(id, name, Nothing)
    End Function

    Public Function Add(ByVal id As String, ByVal name As String, ByVal link As String) As ReferenceList
        Dim referencelist As New ReferenceList(id, name, link)
        MyBase.Add(referencelist)
        Return referencelist
    End Function

    Public Function Count() As Integer
        Return MyBase.Count
    End Function
End Class
