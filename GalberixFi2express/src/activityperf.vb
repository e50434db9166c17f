' Declares an activity performance record as a named, described item and its typed collection.
Imports System.Xml.Serialization
<Serializable(), Fi2Serializable("activityperf")>
Public Class ActivityPerf
    Inherits NamedAndDescribedStandardBase

End Class
Public Class ActivityPerfCollection
    Inherits Fi2ObjectCollection(Of ActivityPerf)
End Class
