' Loads value lists by id from the configured value-list folder and caches each loaded list per id
' in a shared dictionary, so later loads of that id return the same object.
Imports System.Xml.Serialization

''' <summary>
''' Klass för en fi2express värdelista.
''' </summary>
Public Class Valuelist
    Inherits List

    Private Shared cache As New Dictionary(Of String, List)
#Region " Constructors "
    Protected Friend Sub New()
    End Sub
#End Region

#Region " Shared Functions "
    Public Shared Function Load(ByVal listId As String) As List
        If Not cache.ContainsKey(listId) Then
            Dim newValuelist As List = List.Load(listId, ListType.Valuelist)
            If newValuelist Is Nothing Then Return Nothing
            cache.Add(listId, newValuelist)
        End If
        Return cache.Item(listId)
    End Function
#End Region

End Class
