''' <summary>
''' Base of the Fi2 elements.
''' </summary>
Public MustInherit Class ElementBase
    Inherits ObjectBase
End Class

''' <summary>
''' The members every Fi2 standard element has: id and guid attributes, then ids, sysids,
''' classes and values ahead of the element's own members (orders 75 and up).
''' </summary>
Public MustInherit Class StandardBase
    Inherits ElementBase

    <Fi2Attribute("id")> _
    Public Property IdAttribute As String

    <Fi2Attribute("guid")> _
    Public Property GuidAttribute As String

    <Fi2Collection("ids", "fi2_id", 10)> _
    Public Property Ids As New IdCollection

    <Fi2Collection("sysids", "fi2_sysid", 20)> _
    Public Property SysIds As New SysIdCollection

    <Fi2Collection("", "class", 30)> _
    Public Property Classes As New ClassCollection

    <Fi2Collection("", "value", 40)> _
    Public Property Values As New ValueCollection
End Class

Public MustInherit Class NamedStandardBase
    Inherits StandardBase

    <Fi2Element("name", 80)> _
    Public Property Name As String
End Class

Public MustInherit Class DescribedStandardBase
    Inherits StandardBase

    <Fi2Element("descr", 90)> _
    Public Property Description As String
End Class

Public MustInherit Class NamedAndDescribedStandardBase
    Inherits NamedStandardBase

    <Fi2Element("descr", 90)> _
    Public Property Description As String
End Class
