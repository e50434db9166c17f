' Declares an activity plan as a named, described record plus its typed collection.
Imports System.Xml.Serialization
<Serializable(), Fi2Serializable("activityplan")>
Public Class ActivityPlan
    Inherits NamedAndDescribedStandardBase

End Class
Public Class ActivityPlanCollection
    Inherits Fi2ObjectCollection(Of ActivityPlan)
End Class
