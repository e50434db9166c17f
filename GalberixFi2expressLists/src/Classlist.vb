''' <summary>
''' Klass för en fi2express klasslista.
''' </summary>
Public Class Classlist
    Inherits List

    ''' <summary>
    ''' Shared by every caller and never cleared, so each id is read once and later loads return the
    ''' same List object.
    ''' </summary>
    Private Shared cache As New Dictionary(Of String, List)
#Region " Constructors "
    Protected Friend Sub New()
    End Sub
#End Region

#Region " Shared Functions "
    Public Shared Function Load(ByVal listId As String) As List
        If Not cache.ContainsKey(listId) Then
            Dim newClasslist As List = List.Load(listId, ListType.Classlist)
            If newClasslist Is Nothing Then Return Nothing
            cache.Add(listId, newClasslist)
        End If
        Return cache.Item(listId)
    End Function
#End Region

End Class
