' Keeps XML namespace declarations as prefix and URI pairs stored in XmlQualifiedName items and
' keyed by prefix. The array form can be passed directly to XmlSerializerNamespaces when a message
' is written. A second class holds a prefix and namespace as plain settable properties.
Imports System.Collections.ObjectModel
Imports System.Xml

Public NotInheritable Class Fi2NamespaceCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, XmlQualifiedName)

    ''' <summary>
    ''' XmlQualifiedName(prefix, ns) stores the prefix as its Name, so the key is the prefix; adding
    ''' a second item with an existing prefix makes KeyedCollection throw ArgumentException.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As System.Xml.XmlQualifiedName) As String
        Return item.Name
    End Function

#Region "Non public"

    Private Overloads Function Add() As XmlQualifiedName
    End Function

    Private Overloads Function Add(ByVal item As System.Xml.XmlQualifiedName) As Object
    End Function

#End Region

#Region "Public"

    ''' <summary>
    ''' Builds the pair with the prefix in the name slot, e.g. Add("xsi", XsiNamespace) is stored
    ''' under key "xsi", and returns the stored item.
    ''' </summary>
    Public Overloads Function Add(ByVal prefix As String, ByVal ns As String) As XmlQualifiedName
        Dim item As XmlQualifiedName = New XmlQualifiedName(prefix, ns)
        MyBase.Add(item)
        Return item
    End Function

#End Region

End Class

''' <summary>
''' Plain holder of a prefix and namespace URI; both stay Nothing when the parameterless constructor
''' is used.
''' </summary>
Public NotInheritable Class Fi2Namespace

    Private mPrefix As String
    Private mNamespace As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal prefix As String, ByVal ns As String)
        mPrefix = prefix
        mNamespace = ns
    End Sub

    Public Property Prefix() As String
        Get
            Return mPrefix
        End Get
        Set(ByVal value As String)
            mPrefix = value
        End Set
    End Property

    Public Property [Namespace]() As String
        Get
            Return mNamespace
        End Get
        Set(ByVal value As String)
            mNamespace = value
        End Set
    End Property

End Class
