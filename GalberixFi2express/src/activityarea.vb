' Declares an activity area as a named, described record and its typed collection.
Imports System.Xml.Serialization
<Serializable(), Fi2Serializable("activityarea")>
Public Class ActivityArea
    Inherits NamedAndDescribedStandardBase

End Class
Public Class ActivityAreaCollection
    Inherits Fi2ObjectCollection(Of ActivityArea)
End Class
