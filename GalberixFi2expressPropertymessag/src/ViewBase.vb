' Holds what views and view items share: an id attribute and a child item collection, created for
' each instance.
Imports System
Imports System.Xml.Serialization
Imports System.Xml.Schema

Partial Public MustInherit Class ViewBase


    Private mViewItems As New ViewItemCollection

    Public Property IdAttribute() As String

    Public Property ViewItems() As ViewItemCollection
        Get
            Return mViewItems
        End Get
        Set(ByVal value As ViewItemCollection)
            mViewItems = value
        End Set
    End Property

End Class
