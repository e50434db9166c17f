''' <summary>
''' Plain collections; ObjectBase reads them through IList and their Integer indexer.
''' </summary>
Public Class Fi2ObjectCollection(Of T)
    Inherits System.Collections.ObjectModel.Collection(Of T)
End Class

Public Class Fi2StringCollection
    Inherits System.Collections.ObjectModel.Collection(Of String)
End Class
