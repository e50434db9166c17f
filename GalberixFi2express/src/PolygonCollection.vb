''' <summary>
''' Typed collection of Polygon objects; all of its behaviour comes from Fi2ObjectCollection.
''' </summary>
Public Class PolygonCollection
    Inherits Fi2ObjectCollection(Of Polygon)
End Class
